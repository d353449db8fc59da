using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.Diagnostics;
using Infragistics.Shared;
using Infragistics.Excel.FormulaUtilities;
using Infragistics.Excel.FormulaUtilities.CalcEngine;
using Infragistics.Excel.Serialization;
using Drawing = System.Drawing;

namespace Infragistics.Excel
{
    public class WorksheetCell : IWorksheetCell,
												 IFormattedStringOwner,
                                                 IWorksheetCellFormatProxyOwner,
                                                 IComparable<WorksheetCell>
    {
        #region Private variables

        // this stores the calculated value for any formula in this cell
        private object calculatedValue;

        // the CalcReference for this cell that can be dependant on, or depended from
        private CellCalcReference	calcReference;

        // the index of column to which is assigned this cell
		private short columnIndex;

		// the index of row to which is assigned this cell
		private int rowIndex;

        // the value of this cell
		private object value;

		// the worksheet to which this cell belongs
		private Worksheet worksheet;

        // the resolved format data of this cell. this will include all
        // formatting found in the row, column and this cell.
        private WorksheetCellFormatData resolvedFormat;
		#endregion //Private Variables

		#region Constructor
        internal WorksheetCell(Worksheet worksheet, int rowIndex, short columnIndex)
        {
            this.worksheet = worksheet;
			this.columnIndex = columnIndex;
			this.rowIndex = rowIndex;
        }

		#endregion //Constructor	

        #region IComparable<WorksheetCell> Members

        /// <summary>
        /// Sorting uses this ordering, so a list of cells ends up in reading order, left to right
        /// within each row.
        /// </summary>
        int IComparable<WorksheetCell>.CompareTo(WorksheetCell other)
        {
            if (other == null)
                return -1;

            // Ordering is by row first, then by column. A null other sorts after this cell because
            // -1 is returned.
            int diff = this.rowIndex - other.rowIndex;

            if (diff != 0)
                return diff;

            // The column difference cannot overflow because both indexes are shorts widened to
            // int.
            return this.columnIndex - other.columnIndex;
        }

        #endregion

		#region IFormattedStringOwner Methods

		void IFormattedStringOwner.OnUnformattedStringChanged()
		{
		} 

		#endregion //IFormattedStringOwner Methods

		#region IWorksheetCell Methods

        /// <summary>
        /// This clears any cached static value first, so the calc engine cannot keep returning a
        /// stale value after the notification.
        /// </summary>
        void IWorksheetCell.DirtyReference()
        {
            if (this.calcReference != null)
                this.calcReference.ClearCachedStaticValue();

            Workbook wb = this.Worksheet.Workbook;

            // A cell whose worksheet has no workbook has no calc engine to notify.
            if (wb == null)
                return;
            
            // A temporary reference is built only for the notification. It is kept only when the
            // workbook reports that the change mattered, so a cell that nothing depends on does
            // not get a reference allocated.
            CellCalcReference cellCalcRef = this.calcReference ?? new CellCalcReference(this);

            if (wb.NotifyValueChanged(cellCalcRef))
            {
                if (this.calcReference == null)
                    this.calcReference = cellCalcRef;
            }
        }

		void IWorksheetCell.InternalSetValue( object value )
		{
			this.InternalSetValue( value );
		}

        /// <summary>
        /// This rebuilds the compiled formula for this cell. The formula comes from the cell's own
        /// Formula or, failing that, from the data table stored as its value.
        /// </summary>
        void IWorksheetCell.SetFormulaOnCalcReference(bool canClearPreviouslyCalculatedValue)
        {
            Formula formula = this.Formula;

            if (formula == null)
            {
                // if one not exists then yet another value might be used to get formula -
                // as a result of data tables feature
                WorksheetDataTable table = this.AssociatedDataTable;
                if (table != null)
                    formula = table.GetInteriorCellFormula(this);
            }

            // clear calculated value if there is no formula to compile...
            if (formula == null)
            {
                // With no formula left, the stale result must not outlive it. Otherwise Value
                // would keep reporting a number from a formula that is gone.
                this.calculatedValue = null;

                // and remove the formula from the calcReference (to remove old references)
                // note - new created calc references always contain null as a formula
                // so we don't want to call this if a calcReference has not been created
                if (this.calcReference != null)
                    this.calcReference.SetAndCompileFormula(null, canClearPreviouslyCalculatedValue);

                return;
            }
            else
            {
                this.CalcReference.SetAndCompileFormula(formula, canClearPreviouslyCalculatedValue);
            }

            // Cells that depend on this one through data tables are recompiled after it. The list
            // is detached before the loop because their compilation re-registers them and builds
            // it again.
            List<WorksheetCell> dependantCells = this.DataTableDependantCellsInternal;
            if (dependantCells != null)
            {
                // clear dependent cells list, all will be rebuilt during compilation...
                this.DataTableDependantCellsInternal = null;
                // false is passed so that the dependents keep their previously calculated values
                // while they recompile.
                foreach (IWorksheetCell dependentCell in dependantCells)
                    dependentCell.SetFormulaOnCalcReference(false);
            }
        }

		bool IWorksheetCell.HasCellFormat
		{
			get { return this.HasCellFormat; }
		}

		bool IWorksheetCell.IsOnWorksheet
		{
			get { return true; }
		}

		IWorksheetRegionBlockingValue IWorksheetCell.RegionBlockingValue
		{
			get { return this.value as IWorksheetRegionBlockingValue; }
		}

		#endregion //IWorksheetCell Methods

        #region IWorksheetCellFormatProxyOwner Members

        void IWorksheetCellFormatProxyOwner.OnCellFormatValueChanged(CellFormatValue value)
        {
            WorksheetMergedCellsRegion mergedCellsRegion = this.AssociatedMergedCellsRegion;

            switch (value)
            {
                default:
                    {
                        // Do nothing
                        return;
                    }

                case CellFormatValue.Alignment:
                case CellFormatValue.FillPattern:
                case CellFormatValue.FillPatternBackgroundColor:
                case CellFormatValue.FillPatternForegroundColor:
                case CellFormatValue.FormatString:
                case CellFormatValue.Indent:
                case CellFormatValue.Locked:
                case CellFormatValue.Rotation:
                case CellFormatValue.ShrinkToFit:
                case CellFormatValue.Style:
                case CellFormatValue.VerticalAlignment:
                case CellFormatValue.WrapText:
                    {
                        // All these properties need to be set on the merged cell so
                        // the cell that is displayed has the properties.
                        if (mergedCellsRegion != null)
                            Utilities.CopyCellFormatValue( this.CellFormatInternal, mergedCellsRegion.CellFormatInternal, value );

                        break;
                    }

                case CellFormatValue.BottomBorderColor:
                case CellFormatValue.BottomBorderStyle:
                case CellFormatValue.LeftBorderColor:
                case CellFormatValue.LeftBorderStyle:
                case CellFormatValue.RightBorderColor:
                case CellFormatValue.RightBorderStyle:
                case CellFormatValue.TopBorderColor:
                case CellFormatValue.TopBorderStyle:
                    {
                        // All borders need to be applied to the merged cells region
                        if (mergedCellsRegion != null)
                            mergedCellsRegion.OnCellBorderValueChanged( this, value );

                        // When we have custom cell formatting, it may kill the border of the surrounding cells because
                        // the excel stores the formatting for each cell separately instead of making two different cells
                        // share the same border style.

                        // The cell property value that corresponds to the adjacent cell.
                        CellFormatValue oppositeValue = Utilities.GetOppositeBorderValue( value );

                        // Get the adjacent cell.
                        WorksheetCell adjacentCell;
                        // This locates the neighbour that shares the changed edge. The row and
                        // column limits of the worksheet's current format keep the lookup inside
                        // the sheet. GetIfCreated means that a neighbour which was never created
                        // is treated as having no shared border.
                        switch ( value )
                        {
                            case CellFormatValue.BottomBorderColor:
                            case CellFormatValue.BottomBorderStyle:
                                // Make sure the next row is not out of bounds
                                if (this.rowIndex + 1 >= Workbook.GetMaxRowCount(this.Worksheet.CurrentFormat))
                                    goto default;
                                WorksheetRow belowRow = this.worksheet.Rows.GetIfCreated(this.rowIndex + 1);

                                if (belowRow == null)
                                    goto default;

                                adjacentCell = belowRow.Cells.GetIfCreated( this.columnIndex );
                                break;

                            case CellFormatValue.LeftBorderColor:
                            case CellFormatValue.LeftBorderStyle:
                                if (this.columnIndex <= 0)
                                    goto default;

                                adjacentCell = this.worksheet.Rows[this.rowIndex].Cells.GetIfCreated( this.columnIndex - 1 );
                                break;

                            case CellFormatValue.RightBorderColor:
                            case CellFormatValue.RightBorderStyle:
                                // Make sure the next column is not out of bounds
                                if (this.columnIndex + 1 >= Workbook.GetMaxColumnCount(this.Worksheet.CurrentFormat))
                                    goto default;
                                adjacentCell = this.worksheet.Rows[this.rowIndex].Cells.GetIfCreated(this.columnIndex + 1);

                                break;

                            case CellFormatValue.TopBorderColor:
                            case CellFormatValue.TopBorderStyle:
                                if (this.rowIndex <= 0)
                                    goto default;

                                WorksheetRow aboveRow = this.worksheet.Rows.GetIfCreated( this.rowIndex - 1 );

                                if (aboveRow == null)
                                    goto default;

                                adjacentCell = aboveRow.Cells.GetIfCreated( this.columnIndex );
                                break;

                            default:
                                adjacentCell = null;
                                break;
                        }

                        if (adjacentCell != null)
                        {
                            // Use a specific border formatting API when the merged cell has border settings changed.
                            WorksheetMergedCellsRegion adjacentMergedRegion = adjacentCell.AssociatedMergedCellsRegion;
                            if (adjacentMergedRegion != null)
                                adjacentMergedRegion.OnCellBorderValueChanged( adjacentCell, oppositeValue );

                            // If the cell format is not explicitly set, don't set it on the other side.
                            if ( !this.CellFormatInternal.IsValueDefault( value ) )
                            {
                                // If both sides already have the same value, leave the adjacent cell alone.
                                if (object.Equals(CellFormatInternal.GetValue(value), adjacentCell.CellFormatInternal.GetValue(oppositeValue)))
                                    return;

                                // Resetting the opposite edge on the neighbour keeps this cell's
                                // value from being contradicted when the file is written, because
                                // each cell stores its own borders.
                                adjacentCell.CellFormatInternal.ResetValue( oppositeValue );
                            }
                        }

                        break;
                    }
            }
        }

        #endregion

        #region Object overrides

        public override string ToString()
        {
            return this.ToString(this.worksheet.CellReferenceMode, true);
        }

        #endregion //Object overrides	
        
        #region Internal Methods

        internal static void ApplyBlockingValue(IWorksheetRegionBlockingValue value)
        {
            WorksheetCell.ApplyValueToRegion(value.Region, value, true);
        }

        /// <summary>
        /// cellValue is passed by ref so the same routine can write into whichever storage slot the
        /// caller owns. Validation runs before anything changes, so a rejected value leaves the
        /// cell untouched.
        /// </summary>
        internal static void ApplyNewValue(IWorksheetCell cell, WorksheetRow row, ref object cellValue, object newValue, bool checkForBlockingValues)
        {
            WorksheetCell.VerifyNewCellValue(cell, newValue, checkForBlockingValues);

            // Clear the owner of the old value.
            IWorksheetCellOwnedValue cellOwnedValue = cellValue as IWorksheetCellOwnedValue;
            // An owned value is detached from the old cell before the swap, and the new value is
            // attached after it. The ownership link therefore never points at two cells.
            if (cellOwnedValue != null && cellOwnedValue.IsOwnedByAllCellsAppliedTo)
                cellOwnedValue.OwningCell = null;

            // Store the new value.
            cellValue = newValue;

            // Set the owner of the new value.
            cellOwnedValue = cellValue as IWorksheetCellOwnedValue;
            if (cellOwnedValue != null && cellOwnedValue.IsOwnedByAllCellsAppliedTo)
                cellOwnedValue.OwningCell = cell;

            if ( WorksheetCell.ShouldValueSetDefaultFormatString( newValue ) )
            {
                // A date format is applied only when the cell, its column and its row all use
                // General. Any explicit format at any of those levels is left alone.
                if (WorksheetCell.ShouldModifyFormatString(cell, row))
                {
                    DateTime dateValue = (DateTime)newValue;
                    string formatString = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern;

                    // A time part is appended only when the date is not midnight. "tt" becomes
                    // "AM/PM", which is the Excel spelling of the designator. For example, 3:30 PM
                    // in en-US gives "M/d/yyyy h:mm AM/PM".
                    if (dateValue.TimeOfDay.TotalHours != 0)
                        formatString += " " + System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortTimePattern.Replace("tt", "AM/PM");

                    cell.CellFormat.FormatString = formatString;
                }
            }

            // The formula is refreshed before the dirty notification, so dependents recalculate
            // against the new state.
            cell.SetFormulaOnCalcReference(true);
            cell.DirtyReference();
        }

        /// <summary>
        /// This writes the same value into every cell of the region, inclusive on both ends. A null
        /// region does nothing.
        /// </summary>
        private static void ApplyValueToRegion(WorksheetRegion region, object value, bool checkForBlockingValues)
        {
            if (null == region)
                return;

            Worksheet worksheet = region.Worksheet;

            // Get the rows outside of the inner loop
            for (int i = region.FirstRow; i <= region.LastRow; i++)
            {
                WorksheetRow row = worksheet.Rows[i];

                for (int j = region.FirstColumn; j <= region.LastColumn; j++)
                {
                    // When checkForBlockingValues is false, the cell's own blocking value is
                    // neither removed nor rejected. That is what lets ClearBlockingValue wipe a
                    // region that is still marked as blocked.
                    row.Cells[j].InternalSetValue(value, row, checkForBlockingValues);
                }
            }
        }

        internal static void ClearBlockingValue(IWorksheetRegionBlockingValue value)
        {
            WorksheetCell.ApplyValueToRegion(value.Region, null, false);
        }

        /// <summary>
        /// This must run before the workbook is written. It resolves the effective format from the
        /// cell, the column, the row and the default, registers the cell's string in the shared
        /// string table, and queues its comment.
        /// </summary>
        internal void InitSerializationCache(WorkbookSerializationManager serializationManager, WorksheetCellFormatData rowFormatData, WorksheetCellFormatData defaultFormatData, 
			ref bool hasShapes)
        {
            // Get the cell format.
            WorksheetCellFormatData cellFormatData = this.HasCellFormat ? 
                this.CellFormatInternal.Element : 
                defaultFormatData;

            // Get the column format.
            WorksheetColumn column = this.worksheet.HasColumns ? this.worksheet.Columns.GetIfCreated( this.ColumnIndex ) : null;
            WorksheetCellFormatData columnFormatData = column != null && column.HasCellFormat ? 
                column.CellFormatInternal.Element : 
                defaultFormatData;

            // Get the combined formatting data and resolve it.
            WorksheetCellFormatData combinedFormatData = WorksheetCellFormatData.Combine(rowFormatData, columnFormatData, defaultFormatData);

            // Check the workbook formats for the same format.
            WorksheetCellFormatData existingWorkbookFormat = this.worksheet.Workbook.CellFormats.Find(combinedFormatData);
            // A combined format that is missing from the workbook is added only for the duration
            // of the lookup, then removed again. The workbook's format collection is therefore
            // unchanged afterwards.
            WorksheetCellFormatData oldWorkbookFormat = null;

            if (existingWorkbookFormat == null)
            {
                // If the format did not already exist, store it temporarily in the workbook
                // and resolve it.
                oldWorkbookFormat = combinedFormatData;
                this.worksheet.Workbook.CellFormats.Add(combinedFormatData);
            }
            else
            {
                // Otherwise use the one that exists in the workbook.
                combinedFormatData = existingWorkbookFormat;
            }

            // Combine this format with the cell format and the default format in case
            // something was not set in the other formats because of applying format proxies.
            combinedFormatData = WorksheetCellFormatData.Combine(cellFormatData, combinedFormatData, defaultFormatData);

            // Remove the temporarily added format
            if (oldWorkbookFormat != null)
                this.worksheet.Workbook.CellFormats.Remove(oldWorkbookFormat);

            // Resolve the format
            if (serializationManager.ResolvedCellFormatsForCells.TryGetValue(combinedFormatData, out this.resolvedFormat) == false)
            {
                this.resolvedFormat = combinedFormatData.ResolvedCellFormatData();
                serializationManager.ResolvedCellFormatsForCells[combinedFormatData] = this.resolvedFormat;
            }

            // When an equal format is already registered, the registered instance is used, so all
            // such cells share one format index.
            if (serializationManager.AddResolvedFormat(this.resolvedFormat, true) == false)
                this.resolvedFormat = serializationManager.Formats[this.resolvedFormat.IndexInFormatCollection];

            // Check the value for strings.
            FormattedString formattedString;
            if (WorkbookSerializationManager.TryGetLabelValue(this.Value, this.worksheet.Workbook, out formattedString))
            {
                WorkbookSerializationManager.FormattedStringHolder stringHolder = new WorkbookSerializationManager.FormattedStringHolder(
                    formattedString, 0, 0);
                // The shared string table is kept sorted. A negative result is the bitwise
                // complement of the insertion point, which keeps the table sorted as it grows.
                int stringIndex = serializationManager.SharedStringTable.BinarySearch(stringHolder);

                if (stringIndex < 0)
                {
                    // If the string was not found already, add it to the shared string table and perform
                    // its serialization cache operations.
                    serializationManager.SharedStringTable.Insert(~stringIndex, stringHolder);
                    formattedString.InitSerializationCache(serializationManager);
                }

                // Count every string used by a cell rather than just the unique strings.
                serializationManager.TotalStringsUsedInDocument++;
            }

            // Check for comments.
            WorksheetCellComment comment = this.Comment;
            if (comment != null)
            {
                // hasShapes is only ever set to true here, never reset, so the caller can collect
                // the result across many cells.
                hasShapes = true;

                // Initialize the serialization cache on the comment.
                comment.InitSerializationCache(serializationManager);

                // Store the comment on the cached list so it can be sorted later.
                this.worksheet.CommentShapes.Add(comment);
            }
        }

        internal void InternalSetValue(object value)
	    {
		    this.InternalSetValue(value, null);
	    }

        internal void InternalSetValue(object value, WorksheetRow row)
        {
			this.InternalSetValue( value, row, true );
        }


        /// <summary>
        /// Only the top-left cell of a merged region stores a value. Writes to any other merged
        /// cell are silently ignored.
        /// </summary>
        internal void InternalSetValue(object value, WorksheetRow row, bool checkForBlockingValues)
        {
            // If this cell is part of a merged cells region and it is not the upper left
            // cell, don't allow the value to be set.
            WorksheetMergedCellsRegion region = this.AssociatedMergedCellsRegion;
            if (region != null && region.TopLeftCell != this)
                return;

            WorksheetCell.ApplyNewValue(this, row, ref this.value, value, checkForBlockingValues);
	    }

		/// <summary>
		/// This is the runtime check against a value instance, and it assumes a non-null argument.
		/// Any enum is accepted, whatever its underlying type.
		/// </summary>
		internal static bool IsCellValueSupported(object value)
		{
            if (value is byte ||
                value is sbyte ||
                value is short ||
                value is ushort ||
                value is int ||
                value is uint ||
                value is long ||
                value is ulong ||
                value is float ||
                value is double ||
                value is decimal ||
                value is bool ||
                value is char ||
                value is DateTime ||
                value is string ||
                value is StringBuilder ||
                value is DBNull ||
                value is ErrorValue ||
                value is FormattedString ||
                value is Formula ||
                value is WorksheetDataTable ||
                value is Guid)
            {
                return true;
            }

            if (value.GetType().IsEnum)
                return true;

			return false;
		}

        internal void SetCellFormat(WorksheetCellFormatData data)
        {
            if (this.CellFormatProxy == null)
                this.CacheCellFormatProxy(data);
            else
                this.CellFormatInternal.SetFormatting(data);
        }

        /// <summary>
        /// A cell that joins a merged region as anything but its top-left cell loses its comment
        /// and value. The clearing happens before the association is recorded, because once the
        /// cell is marked as merged, writes to it are ignored.
        /// </summary>
        internal void SetMergedCell( WorksheetMergedCellsRegion regionIfMergedCells )
        {
            if (regionIfMergedCells != null &&
                regionIfMergedCells.TopLeftCell != this)
            {
                // Clear the members
                this.Comment = null;
                this.Value = null;
            }

            this.AssociatedMergedCellsRegion = regionIfMergedCells;
        }

		#endregion Internal Methods

		#region Private Methods

        /// <summary>
        /// Without initial data the proxy starts from a clone of the workbook default with Style
        /// switched off, so the shared default element is never changed.
        /// </summary>
        private void CacheCellFormatProxy(WorksheetCellFormatData initialData)
        {
            Workbook workbook = this.worksheet.Workbook;
            GenericCachedCollection<WorksheetCellFormatData> packedCollection = workbook.CellFormats;

            // Without initial data, start from a copy of the default format.
            if ( initialData == null )
            {
                initialData = (WorksheetCellFormatData)packedCollection.DefaultElement.Clone();
                initialData.Style = false;
            }

            this.CellFormatProxy = new WorksheetCellFormatProxy(
                initialData,
                packedCollection,
                workbook);
        }

		/// <summary>
		/// This returns the existing neighbour across the given border edge, or null at the sheet
		/// edge or when the neighbour was never created.
		/// </summary>
		private WorksheetCell GetAdjacentBorderCell( CellFormatValue value )
		{
			switch ( value )
			{
				case CellFormatValue.BottomBorderColor:
				case CellFormatValue.BottomBorderStyle:
                    // Make sure the next row is not out of bounds
                    if (this.RowIndex + 1 >= Workbook.GetMaxRowCount(this.Worksheet.CurrentFormat))
                        goto default;

                    WorksheetRow belowRow = this.Worksheet.Rows.GetIfCreated(this.RowIndex + 1);

                    if (belowRow == null)
                        goto default;

                    return belowRow.Cells.GetIfCreated(this.ColumnIndex);

				case CellFormatValue.LeftBorderColor:
				case CellFormatValue.LeftBorderStyle:
                    if (this.ColumnIndex <= 0)
                        goto default;

                    return this.Worksheet.Rows[this.RowIndex].Cells.GetIfCreated(this.ColumnIndex - 1);

				case CellFormatValue.RightBorderColor:
				case CellFormatValue.RightBorderStyle:
                    // Make sure the next column is not out of bounds
                    if (this.ColumnIndex + 1 >= Workbook.GetMaxColumnCount(this.Worksheet.CurrentFormat))
                        goto default;

                    return this.Worksheet.Rows[this.RowIndex].Cells.GetIfCreated(this.ColumnIndex + 1);

				case CellFormatValue.TopBorderColor:
				case CellFormatValue.TopBorderStyle:
                    if (this.RowIndex <= 0)
                        goto default;

                        WorksheetRow aboveRow = this.Worksheet.Rows.GetIfCreated(this.RowIndex - 1);

                        if (aboveRow == null)
                            goto default;
                        return aboveRow.Cells.GetIfCreated(this.ColumnIndex);
                    
				default:
                    return null;
            }
		}

        /// <summary>
        /// All sizes are in twips. The default box is 2160 by 1185, which is 1.5 inches by about
        /// 0.82 inches at 1440 twips per inch. It sits 240 twips right of the cell and 150 twips
        /// above its top, but never above 30.
        /// </summary>
        private void InitializeDefaultCommentBounds(WorksheetCellComment comment)
        {
            WorkbookFormat currentFormat = this.worksheet.CurrentFormat;
            int maxRows = Workbook.GetMaxRowCount( currentFormat );
            int maxColumns = Workbook.GetMaxColumnCount( currentFormat );
            Drawing::Rectangle cellBounds = this.GetBoundsInTwips();
            int left = cellBounds.Right + 240;
            int top = Math.Max(30, cellBounds.Top - 150);

            // See if there is enough room in the sheet for the default width. If not, place the comment so the right edge of the box
            // lines up with the left edge of the cell.
            Drawing::Rectangle columnCellBounds = this.worksheet.Rows[0].Cells[maxColumns - 1].GetBoundsInTwips();
            int scrollAreaRight = columnCellBounds.Right;

            // When the box would overrun the last column, it flips to the left of the cell. For a
            // cell whose left edge is 5000, the box's left edge becomes 5000 - 240 - 2160 = 2600.
            if (left + 2160 > scrollAreaRight - 30)
                left = cellBounds.Left - 240 - 2160;

            // See if there is enough room in the sheet for the default height. If not, place the comment so the box stays in view and
            // the arrow is pointing to the cell
            Drawing::Rectangle rowCellBounds = this.worksheet.Rows[maxRows - 1].Cells[0].GetBoundsInTwips();
            int scrollAreaBottom = rowCellBounds.Bottom;

            int defaultHeight;
            // When the box would overrun the last row, it moves up so that its bottom stays 30
            // twips inside the sheet and its arrow lines up with the cell.
            if (top + 1185 + 30 > scrollAreaBottom)
            {
                // The gutter adjustment is to make the height of the comment line up the arrow with the center of the cell.
                defaultHeight = 1185;
                top = Math.Min(scrollAreaBottom - 30, cellBounds.Top + 120) - defaultHeight;
            }

            Drawing::Rectangle rect = new Drawing::Rectangle(left, top, 2160, 1185);
            comment.SetBoundsInTwips(this.worksheet, rect);
        }

        /// <summary>
        /// This is called whenever a proxy is assigned. Each border still at default is filled
        /// first from the row for top and bottom, or the column for left and right. A formatted
        /// neighbour's opposite edge then wins, because it is applied last.
        /// </summary>
        private void InitializeDefaultCellProxyData(WorksheetCellFormatProxy proxy)
        {
            if (proxy == null)
                return;

            WorksheetRow row = this.Worksheet.Rows[this.RowIndex];
            WorksheetColumn column = this.Worksheet.Columns.GetIfCreated( this.ColumnIndex );

            CellFormatValue[] overridableValues = new CellFormatValue[]
                {
                    // Get the cell format values that can be inherited from the
                    // row and column.
                    CellFormatValue.BottomBorderColor,
                    CellFormatValue.BottomBorderStyle,
                    CellFormatValue.LeftBorderColor,
                    CellFormatValue.LeftBorderStyle,
                    CellFormatValue.RightBorderColor,
                    CellFormatValue.RightBorderStyle,
                    CellFormatValue.TopBorderColor,
                    CellFormatValue.TopBorderStyle
                };

            foreach (CellFormatValue cellFormatValue in overridableValues)
            {
                if (proxy.IsValueDefault(cellFormatValue))
                {
                    RowColumnBase baseFromWhichToInherit = null;
                    WorksheetCell adjacentCell;

                    switch (cellFormatValue)
                    {
                        case CellFormatValue.BottomBorderColor:
                        case CellFormatValue.BottomBorderStyle:
                        case CellFormatValue.TopBorderColor:
                        case CellFormatValue.TopBorderStyle:
                            baseFromWhichToInherit = row;
                            break;

                        case CellFormatValue.LeftBorderColor:
                        case CellFormatValue.LeftBorderStyle:
                        case CellFormatValue.RightBorderColor:
                        case CellFormatValue.RightBorderStyle:
                            baseFromWhichToInherit = column;
                            break;
                    }

                    // Copy the value from the row or column.
                    if (baseFromWhichToInherit != null && baseFromWhichToInherit.HasCellFormat)
                        Utilities.CopyCellFormatValue( baseFromWhichToInherit.CellFormatInternal, proxy, cellFormatValue );

                    // Copy the value from the adjacent cell if it has special formatting.
                    adjacentCell = this.GetAdjacentBorderCell(cellFormatValue);

                    if (adjacentCell != null && adjacentCell.HasCellFormat)
                        proxy.SetValue(cellFormatValue, adjacentCell.CellFormatInternal.GetValue( Utilities.GetOppositeBorderValue(cellFormatValue) ));
                }
            }
        }

        /// <summary>
        /// A null format string counts as General. The comparison ignores case and uses the
        /// invariant culture.
        /// </summary>
        private static bool IsGeneralFormat(string formatString)
        {
            return
                formatString == null ||
                StringComparer.InvariantCultureIgnoreCase.Compare(formatString, "General") == 0;
        }

        private static bool ShouldModifyFormatString(IWorksheetCell cell, WorksheetRow row)
        {
            string formatString = cell.HasCellFormat ? cell.CellFormat.FormatString : null;

            if (IsGeneralFormat(formatString) == false)
                return false;

            WorksheetColumn column = cell.Worksheet.Columns.GetIfCreated( cell.ColumnIndex );

            if (column != null)
            {
                formatString = column.HasCellFormat ? column.CellFormat.FormatString : null;

                if (IsGeneralFormat(formatString) == false)
                    return false;
            }

            if (row == null)
                row = cell.Worksheet.Rows[cell.RowIndex];

            formatString = row.HasCellFormat ? row.CellFormat.FormatString : null;

            if (IsGeneralFormat(formatString) == false)
                return false;

            return true;
        }

        private static bool ShouldValueSetDefaultFormatString(object value)
        {
            if (value is DateTime)
                return true;

            return false;
        }

        /// <summary>
        /// This limit is checked on the text length of a string, FormattedString or StringBuilder.
        /// Values of other types pass through untouched. A value longer than 32767 characters is
        /// rejected.
        /// </summary>
        private static void VerifyStringLength(object newValue)
        {
            int stringLength = 0;

            if ((newValue as String) != null)
                stringLength = ((string)newValue).Length;

            if (stringLength == 0)
            {
                FormattedString fmtStr = newValue as FormattedString;

                if (fmtStr != null)
                    stringLength = fmtStr.UnformattedString.Length;
            }

            if (stringLength == 0)
            {
                StringBuilder strBuilder = newValue as StringBuilder;

                if (strBuilder != null)
                    stringLength = strBuilder.Length;
            }

            if (32767 < stringLength)
            {
                throw new ArgumentException( string.Format( SR.GetString( "LE_ArgumentException_CellValueStringLength" ), 32767 ) );
            }
        }

        /// <summary>
        /// Formulas and data tables must be applied through their own APIs, and Circularity is
        /// produced only by the calc engine, so none of these can be assigned through Value.
        /// </summary>
        internal static void VerifyDirectSetValue(object value)
        {
            if (value is Formula)
                throw new System.InvalidOperationException( SR.GetString( "LE_InvalidOperationException_CantSetFormulaDirectly" ) );

            if (value is WorksheetDataTable)
                throw new System.InvalidOperationException( SR.GetString( "LE_InvalidOperationException_CantSetDataTableDirectly" ) );

            if ( (value as ErrorValue) == ErrorValue.Circularity )
                throw new System.InvalidOperationException( SR.GetString( "LE_InvalidOperationException_CantSetCircularityErrorDirectly" ) );
        }

        /// <summary>
        /// Cells already in a merged region always cause a failure. A different blocking value is
        /// removed when its region lies wholly inside the new region; otherwise it also causes a
        /// failure.
        /// </summary>
        internal static void VerifyRegionForBlockingValue(IWorksheetRegionBlockingValue value, WorksheetRegion region)
        {
            // Loop through all the cells to make sure nothing else is blocking.
            Worksheet worksheet = region.Worksheet;

            for (int i = region.FirstRow; i <= region.LastRow; i++)
            {
                WorksheetRow row = worksheet.Rows[i];

                for (int j = region.FirstColumn; j <= region.LastColumn; j++)
                {
                    WorksheetCell cell = row.Cells[j];

                    if ( cell.AssociatedMergedCellsRegion != null )
                        value.ThrowExceptionWhenMergedCellsInRegion();

                    IWorksheetRegionBlockingValue otherBlockingValue = ( (IWorksheetCell)cell ).RegionBlockingValue;

                    if (otherBlockingValue != null && otherBlockingValue != value)
                    {
                        WorksheetRegion otherRegion = otherBlockingValue.Region;

                        if (otherRegion != null)
                        {
                            if (region.Contains(otherRegion))
                                otherBlockingValue.RemoveFromRegion();
                            else
                                otherBlockingValue.ThrowBlockingException();
                        }
                    }
                }
            }
        }

        internal static void VerifyNewCellValue(IWorksheetCell cell, object newValue, bool checkForBlockingValues)
        {
            // Check the string length to make sure it is not too long.
            WorksheetCell.VerifyStringLength(newValue);

            // Remove any existing values.
            if (checkForBlockingValues)
            {
                // A blocking value can be overwritten only when it covers this single cell.
                // Overwriting one cell of a larger blocked region throws.
                IWorksheetRegionBlockingValue blockingValue = cell.RegionBlockingValue;
                if (blockingValue != null)
                {
                    WorksheetRegion region = blockingValue.Region;

                    // If the cell is the only cell in the region, remove the blocking region
                    // from inside the blocking value.
                    if (region.FirstRow == region.LastRow && region.FirstColumn == region.LastColumn)
                    {
                        blockingValue.RemoveFromRegion();
                    }
                    else
                    {
                        // Otherwise, throw an exception saying it is impossible.
                        blockingValue.ThrowBlockingException();
                    }
                }
            }

            // Only allow certain types
            if ( newValue != null && WorksheetCell.IsCellValueSupported( newValue ) == false )
                throw new NotSupportedException( SR.GetString( "LE_NotSupportedException_CellType", newValue.GetType() ) );

            // Make sure the new value can be assigned to this cell.
            IWorksheetCellOwnedValue cellOwnedValue = newValue as IWorksheetCellOwnedValue;
            if ( cellOwnedValue != null )
                cellOwnedValue.VerifyNewOwner( cell );
        }

        /// <summary>
        /// The format, the formula and the column index are all checked against the limits of
        /// testFormat. The highest allowed column index is the format's column count minus one.
        /// </summary>
        internal void VerifyFormatLimits(FormatLimitErrors limitErrors, WorkbookFormat testFormat)
        {
            // The cell format of an empty cell is null, so only verify it when the proxy exists.
            WorksheetCellFormatProxy proxy = this.CellFormatProxy;
            if ( proxy != null )
                proxy.Element.VerifyFormatLimits( limitErrors, testFormat );

            Formula formula = this.Formula;
            if (formula != null)
            {
                CellReferenceMode cellReferenceMode = this.Worksheet.Workbook != null ? this.Worksheet.Workbook.CellReferenceMode : CellReferenceMode.A1;
                formula.VerifyFormatLimits(limitErrors, testFormat, cellReferenceMode, true);
            }

            int maxColumns = Workbook.GetMaxColumnCount(testFormat) - 1;
            if (maxColumns < this.columnIndex)
                limitErrors.AddError(string.Format(SR.GetString("LE_FormatLimitError_MaxColumnIndex"), this.columnIndex, maxColumns));
        }

		#endregion Private Methods

		#region Public Properties

		/// <summary>
		/// Returns the data table if there is one associated with this cell.
		/// </summary>
		public WorksheetDataTable AssociatedDataTable
		{
			get
			{
				return this.ValueInternal as WorksheetDataTable;
			}
		}

		/// <summary>
		/// Get the merged cells region which contains this cell.
		/// </summary>
		public WorksheetMergedCellsRegion AssociatedMergedCellsRegion
		{
			get
			{
				WorksheetMergedCellsRegion mergedCellsRegion;
				// Merged membership, comments, formats and dependent lists live in worksheet
				// dictionaries keyed by this cell, not in fields. An undecorated cell therefore
				// stays small.
				if ( this.Worksheet.CellOwnedAssociatedMergedCellsRegions.TryGetValue( this, out mergedCellsRegion ) )
					return mergedCellsRegion;

				return null;
			}
			internal set
			{
				if ( value == null )
					this.Worksheet.CellOwnedAssociatedMergedCellsRegions.Remove( this );
				else
					this.Worksheet.CellOwnedAssociatedMergedCellsRegions[this] = value;
			}
		}

		/// <summary>
        /// Gets the formatting of this cell.<seealso cref="IWorksheetCellFormat"/>
        /// </summary>
        /// <value>The object which contains the cell formatting.</value>
		/// <seealso cref="WorksheetRow.CellFormat"/>
		/// <seealso cref="WorksheetCellFormat"/>
        public IWorksheetCellFormat CellFormat
        {
            get { return this.CellFormatInternal; }
        }

        /// <summary>
        /// Returns the zero based index of the column to which this cell belongs.
        /// </summary>
        /// <value>zero based index of the column</value>
        public int ColumnIndex
        {
            get { return this.columnIndex; }
        }

        /// <summary>
		/// Returns true if this cell has a comment applied.
		/// </summary>
		public bool HasComment
		{
			get { return null != this.Comment; }
		}

   		/// <summary>
		/// If this cell contains a formula this property will return it. Otherwise this property
		/// will return null.
		/// </summary>
		public Formula Formula
		{
			get { return this.ValueInternal as Formula; }			
		}

		/// <summary>
        /// Returns the zero based index of the row to which this cell belongs.
        /// </summary>
        /// <value>zero based index of the row</value>
        public int RowIndex
        {
            get { return this.rowIndex; }
        }

        /// <summary>
        /// Gets/Sets the value of the cell.
        /// </summary>
        /// <value>value of the cell</value>
		/// <remarks>
		/// <para>When the cell holds a <see cref="Formula"/> or a <see cref="WorksheetDataTable"/>, the calculated value is returned.
		/// Formulas and data tables cannot be set directly through this property.</para>
		/// <para>When a <see cref="DateTime"/> is assigned and the cell, its column and its row all use the General format,
		/// the short date format of the current culture is applied to the cell.</para>
		/// </remarks>
		public object Value
		{
			// A formula or data table cell reports its calculated result. Reading Value can
			// therefore trigger a calculation through EnsureCalculated.
			get
			{
				object v = this.ValueInternal;
				if ( v is Formula || v is WorksheetDataTable )
					return this.CalculatedValue;

				return v; 
			}
			set
			{
				WorksheetCell.VerifyDirectSetValue(value);
				this.InternalSetValue(value);
			}
		}

		/// <summary>
        /// The worksheet to which this cell belongs.
        /// </summary>
        /// <value><see cref="Worksheet"/> object to which the cell belongs.</value>
		public Worksheet Worksheet
		{
			get { return worksheet; }
		}

		#endregion // Public Properties

		#region Internal Properties

		#region CachedRegion

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		internal WorksheetRegion CachedRegion
		{
			get
			{
				WorksheetRegion region;
				if ( !this.Worksheet.CellOwnedCachedRegions.TryGetValue( this, out region ) )
				{
					// The single-cell region is created on first use and cached by the worksheet,
					// so repeated calls return the same instance.
					region = worksheet.GetCachedRegion( rowIndex, columnIndex, rowIndex, columnIndex );
					this.Worksheet.CellOwnedCachedRegions[this] = region;
				}

				return region;
			}
		}

		#endregion //CachedRegion

		#region CalcReference

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		internal CellCalcReference CalcReference
		{
			get
			{
				if ( null == this.calcReference )
                    this.calcReference = new CellCalcReference( this );

				return this.calcReference;
			}
		}

		internal bool HasCalcReference
		{
			get { return !(this.calcReference == null); }
        }

        #endregion //CalcReference

        #region CalculatedValue

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        internal object CalculatedValue
        {
            get
            {
                if ( this.calcReference != null ) 
                    this.calcReference.EnsureCalculated();

                return this.calculatedValue;
            }
            set
            {
                this.calculatedValue = value;
            }
        }

        #endregion //CalculatedValue	

        #region CellFormatInternal

        [DebuggerBrowsable( DebuggerBrowsableState.Never )]
        internal WorksheetCellFormatProxy CellFormatInternal
        {
            get
            {
                WorksheetCellFormatProxy proxy = this.CellFormatProxy;

                // Reading this creates and stores a proxy, which makes HasCellFormat true from
                // then on. Use HasCellFormat to test for formatting without creating one.
                if (proxy == null)
                {
                    Workbook workbook = this.worksheet.Workbook;
                    GenericCachedCollection<WorksheetCellFormatData> packedCollection =
                        workbook.CellFormats;

                    proxy = new WorksheetCellFormatProxy(packedCollection, workbook, this);
                    this.CellFormatProxy = proxy;
                    proxy.Style = false;
                }

                return proxy;
            }
        }

        #endregion CellFormatInternal

        #region Comment

        /// <summary>
        /// Gets or sets the comment applied to this cell.
        /// </summary>
        /// <value>The <see cref="WorksheetCellComment"/> of the cell, or null if there is none.</value>
		public WorksheetCellComment Comment
		{
			get
			{
				WorksheetCellComment comment;
				if ( this.Worksheet.CellOwnedComments.TryGetValue( this, out comment ) )
					return comment;

				return null;
			}
			set
			{
				// The new comment is validated and sited before the old one is detached. A throw
				// from an unanchored comment therefore leaves the cell's existing comment in
				// place.
				WorksheetCellComment comment = this.Comment;
				if ( comment != value )
				{
					if ( value != null )
					{
						// Initialize the default values immediately.
						if ( value.TopLeftCornerCell == null && value.BottomRightCornerCell == null )
							this.InitializeDefaultCommentBounds( value );

						if ( value.TopLeftCornerCell == null || value.BottomRightCornerCell == null )
							throw new System.InvalidOperationException( SR.GetString( "LE_InvalidOperationException_AnchorCommentBeforeApplyingToCell" ) );

						value.OnSitedOnWorksheet( this.Worksheet );
					}

					if ( comment != null )
						comment.Cell = null;

					comment = value;

					if ( comment == null )
						this.Worksheet.CellOwnedComments.Remove( this );
					else
						this.Worksheet.CellOwnedComments[this] = comment;

					if ( comment != null )
					{
						comment.Cell = this;

						// A missing author is taken from the workbook's document properties,
						// falling back to an empty string, so Author is never left null here.
						if ( comment.Author == null )
						{
							if ( worksheet.Workbook != null && worksheet.Workbook.DocumentProperties.Author != null )
								comment.Author = worksheet.Workbook.DocumentProperties.Author;
							else
								comment.Author = string.Empty;
						}
					}
				}
			}
		}

        #endregion //Comment	

		#region DataTableDependantCells

		/// <summary>
		/// Returns a list of cells that are dependant on this cells formula result because
		/// they have tables with this cell assigned to a row or column.
		/// </summary>
		internal List<WorksheetCell> DataTableDependantCells
		{
			get
			{
				List<WorksheetCell> dependeantCells = this.DataTableDependantCellsInternal;

				if (dependeantCells == null)
				{
					dependeantCells = new List<WorksheetCell>();
					this.DataTableDependantCellsInternal = dependeantCells;
				}

				return dependeantCells;
			}
		}

		#endregion //DataTableDependantCells	

		#region HasCellFormat

		internal bool HasCellFormat
		{
			get 
			{ 
				// A merged cell without its own proxy reports the region's formatting.
				if ( this.CellFormatProxy != null )
					return true;

				WorksheetMergedCellsRegion mergedCellsRegion = this.AssociatedMergedCellsRegion;

				if ( mergedCellsRegion == null )
					return false;

				return mergedCellsRegion.HasCellFormat;
			}
		}

		#endregion // HasCellFormat

		#region HasData

		internal bool HasData
		{
			get
			{
				if ( null != this.value )
					return true;

				// Only a value or non-default formatting counts as data. A proxy left at its
				// defaults does not.
				if ( this.HasCellFormat && !this.CellFormatInternal.HasDefaultValue )
					return true;
                
				return false;
			}
		}

		#endregion // HasData

        #region ResolvedFormat

        internal WorksheetCellFormatData ResolvedFormat
        {
            get { return this.resolvedFormat; }
        }

        #endregion // ResolvedFormat

        #region ValueInternal

        internal object ValueInternal
		{
			get
			{
				WorksheetMergedCellsRegion mergedCellsRegion = this.AssociatedMergedCellsRegion;

                // If this cell is part of a merged cells region and it is not the upper left
                // cell, return null.
				if (mergedCellsRegion != null && mergedCellsRegion.TopLeftCell != this)
					return null;

                 return this.value;
			}
        }

        #endregion ValueInternal

        #region Private Properties

        #region CellFormatProxy

        private WorksheetCellFormatProxy CellFormatProxy
        {
            get
            {
                WorksheetCellFormatProxy cellFormatProxy;
                if ( this.Worksheet.CellOwnedCellFormats.TryGetValue( this, out cellFormatProxy ) )
                    return cellFormatProxy;

                return null;
            }
            set
            {
                if ( value == null )
                    this.Worksheet.CellOwnedCellFormats.Remove( this );
                else
                    this.Worksheet.CellOwnedCellFormats[this] = value;

                // Each new proxy inherits its defaults from the row, the column and the
                // neighbouring borders as soon as it is assigned.
                this.InitializeDefaultCellProxyData(value);
            }
        }

        #endregion CellFormatProxy

		#region DataTableDependantCellsInternal

		private List<WorksheetCell> DataTableDependantCellsInternal
		{
			get
			{
				List<WorksheetCell> dependantCells;
				if ( this.Worksheet.CellOwnedDataTableDependantCells.TryGetValue( this, out dependantCells ) )
					return dependantCells;

				return null;
			}
			set
			{
				if ( value == null )
					this.Worksheet.CellOwnedDataTableDependantCells.Remove( this );
				else
					this.Worksheet.CellOwnedDataTableDependantCells[this] = value;
			}
		}

		#endregion //DataTableDependantCellsInternal

        #endregion //Private Properties
        #endregion //Internal Properties

		#region Public Methods

		/// <summary>
		/// Parses a formula string and applies the resulting formula to this cell.
		/// </summary>
		/// <param name="value">The formula string to parse.</param>
        public void ApplyFormula(string value)
        {
            Workbook workbook = this.Worksheet.Workbook;
            bool parsedNow = false;

            // Only R1C1 formulas are cached, keyed by their text, so repeated applications of the
            // same string skip parsing.
            if (workbook != null && workbook.CellReferenceMode == CellReferenceMode.R1C1)
            {
                Formula resultingFormula;
                if (workbook.ParsedR1C1Formulas.TryGetValue(value, out resultingFormula))
                {
                    resultingFormula.ApplyTo(this);
                    return;
                }

                parsedNow = true;
            }

            Formula formula = Infragistics.Excel.Formula.Parse(value, workbook);

            // The formula is added to the cache only after Parse succeeds, so a parse failure
            // leaves the cache unchanged.
            if (parsedNow)
                workbook.ParsedR1C1Formulas.Add(value, formula);

            formula.ApplyTo(this);
        }



		/// <summary>
		/// Clears the comment for this cell.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ClearComment()
		{
			this.Comment = null;
		}

		/// <summary>
        /// Returns a rectangle specifying the position of the cell within the worksheet in twips.
        /// </summary>
        /// <returns>Rectangle specifying the cell's position in twips.</returns>
		public Drawing::Rectangle GetBoundsInTwips()
		{
			return this.GetBoundsInTwips( PositioningOptions.None );
		}


		/// <summary>
		/// Returns the cells boundary in twips (1440 twips/inch)
		/// </summary>
		/// <param name="options">An optional <see cref="PositioningOptions"/> parameter that can be used to 
		/// specify without scaling.</param>
        /// <returns>Rectangle specifying the cell's position in twips.</returns>
		public Drawing::Rectangle GetBoundsInTwips( PositioningOptions options )
		{
			// The anchor runs from offset (0,0) to offset (100,100) within this same cell, which
			// covers the whole cell.
			return WorksheetShape.GetBoundsInTwips( this, Infragistics.Excel.Utilities.PointFEmpty, this, new Drawing::PointF( 100, 100 ), options );
        }

		/// <summary>
        /// Determines whether the specified type is supported for automatic conversion when being
		/// set as a cell value in the Worksheet. 
        /// </summary>
        /// <param name="cellType">The Type to check</param>
		/// <returns>A boolean representing whether or not the the specified type is supported for 
		/// automatic conversion when being set as a cell value</returns>
		public static bool IsCellTypeSupported( System.Type cellType )
		{
			if (cellType == null)
				throw new ArgumentNullException("cellType");

			// Check for all types that will be cast
			if ( cellType.IsEnum)
				return true;

			// The match is by full type name, so subclasses of StringBuilder or FormattedString
			// are not accepted here. Unlike IsCellValueSupported, ArrayFormula is listed and
			// "System.Enum" is matched as a name.
			switch (cellType.FullName)
			{
				// Type casts
				case "System.Byte":
				case "System.SByte":	
				case "System.Int16":	
				case "System.Int64":
				case "System.UInt16":	
				case "System.UInt64":
				case "System.UInt32":
				case "System.Int32":
				case "System.Single":	
				case "System.Double":
				case "System.Boolean":
				case "System.Char":
				case "System.Enum":
				case "System.Decimal":
				case "System.DateTime":
				case "System.String":
				case "System.Text.StringBuilder":
				case "System.DBNull":
				case "System.Guid":
				// Special types
				case "Infragistics.Excel.ErrorValue":
				case "Infragistics.Excel.FormattedString":
				case "Infragistics.Excel.Formula":
				case "Infragistics.Excel.ArrayFormula":
				case "Infragistics.Excel.WorksheetDataTable":
					return true;

				default:                    
					return false;
			}
		}


        /// <summary>
		/// Returns a representation of this cell in an Excel cell reference formula using relative references.
		/// </summary>
		/// <param name="cellReferenceMode">The CellReferenceMode to use when building the reference.</param>
		/// <param name="includeWorksheetName">If true, the worksheet name will be specified in the result.</param>
        /// <returns>String containing the cell reference.</returns>
		public string ToString( CellReferenceMode cellReferenceMode, bool includeWorksheetName )
		{
            // Don't give out absolute references
            return this.ToString( cellReferenceMode, includeWorksheetName, true, true );
		}


		/// <summary>
		/// Returns a representation of this cell in an Excel cell reference formula.
		/// </summary>
		/// <param name="cellReferenceMode">The CellReferenceMode to use when building the reference.</param>
		/// <param name="includeWorksheetName">If true, the worksheet name will be specified in the result.</param>
		/// <param name="useRelativeColumn">If true, the relative column reference will be used.</param>
		/// <param name="useRelativeRow">If true, the relative row reference will be used.</param>
        /// <returns>String containing the cell reference.</returns>
		public string ToString(CellReferenceMode cellReferenceMode, bool includeWorksheetName, bool useRelativeColumn, bool useRelativeRow)
		{
			return
				( includeWorksheetName ? Utilities.CreateReferenceString( null, this.worksheet.Name ) : string.Empty ) +
				Infragistics.Excel.FormulaUtilities.CellAddress.GetCellReferenceString(
					rowIndex,
					columnIndex,
                    useRelativeRow,
                    useRelativeColumn,
					this.worksheet.CurrentFormat,
					this,
					false,
					cellReferenceMode );
		}

		#endregion //Public Methods
	}
}
