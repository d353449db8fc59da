/*
 * Exposes one cell-format data element through IWorksheetCellFormat, reading every value from the
 * base class's element and writing changes back through it. Each property setter skips an equal
 * value, wraps the write in the base's BeforeSet and AfterSet, and then tells the optional owner
 * which CellFormatValue changed. GetValue, SetValue and ResetValue map a CellFormatValue to its
 * property, while GetDefaultValue and IsValueDefault give the value ResetValue restores.
 * SetFormatting copies a whole format from another source and raises one owner notification for
 * each value that ends up different.
 */
namespace Infragistics.Excel
{
	using System;

	using Infragistics.Excel.Serialization;
	using System.Drawing;
	using Infragistics.Shared;

	internal class WorksheetCellFormatProxy : GenericCacheElementProxy<WorksheetCellFormatData>, IWorksheetCellFormat
	{
		/// <summary>
		/// Created on the first read of Font and kept, so later reads return the same accessor.
		/// </summary>
		private WorkbookFontOwnerAccessor		fontAccessor;
		/// <summary>
		/// Receives a notification for each changed value; it stays null with the first
		/// constructor, which then makes every change silent.
		/// </summary>
		private IWorksheetCellFormatProxyOwner	owner;
		
		public WorksheetCellFormatProxy(WorksheetCellFormatData target, GenericCachedCollection<WorksheetCellFormatData> parentCollection, Workbook workbook) : base(target, parentCollection, workbook)
		{
		}

		/// <summary>
		/// Starts on the collection's DefaultElement, so a new proxy reads the collection's default
		/// values until a setter or SetFormatting changes them.
		/// </summary>
		public WorksheetCellFormatProxy( GenericCachedCollection<WorksheetCellFormatData> parentCollection, Workbook workbook, IWorksheetCellFormatProxyOwner owner )
			: this( parentCollection.DefaultElement, parentCollection, workbook )
		{
			this.owner = owner;
		}

		/// <summary>
		/// Gives the value each CellFormatValue takes after ResetValue. The boxed types match those
		/// GetValue returns, which the object.Equals test in IsValueDefault relies on.
		/// </summary>
		public static object GetDefaultValue( CellFormatValue value )
		{
			switch ( value )
			{
				case CellFormatValue.Alignment:
					return HorizontalCellAlignment.Default;
				case CellFormatValue.BottomBorderColor:
					return Utilities.ColorEmpty;
				case CellFormatValue.BottomBorderStyle:
					return CellBorderLineStyle.Default;
				case CellFormatValue.FillPattern:
					return FillPatternStyle.Default;
				case CellFormatValue.FillPatternBackgroundColor:
					return Utilities.ColorEmpty;
				case CellFormatValue.FillPatternForegroundColor:
					return Utilities.ColorEmpty;
				case CellFormatValue.FormatString:
					return null;
				// Indent and Rotation both default to -1, boxed as int.
				case CellFormatValue.Indent:
					return (int)-1;
				case CellFormatValue.LeftBorderColor:
					return Utilities.ColorEmpty;
				case CellFormatValue.LeftBorderStyle:
					return CellBorderLineStyle.Default;
				case CellFormatValue.Locked:
					return ExcelDefaultableBoolean.Default;
				case CellFormatValue.RightBorderColor:
					return Utilities.ColorEmpty;
				case CellFormatValue.RightBorderStyle:
					return CellBorderLineStyle.Default;
				case CellFormatValue.Rotation:
					return (int)-1;
				case CellFormatValue.ShrinkToFit:
					return ExcelDefaultableBoolean.Default;
				case CellFormatValue.Style:
					return false;
				case CellFormatValue.TopBorderColor:
					return Utilities.ColorEmpty;
				case CellFormatValue.TopBorderStyle:
					return CellBorderLineStyle.Default;
				case CellFormatValue.VerticalAlignment:
					return VerticalCellAlignment.Default;
				case CellFormatValue.WrapText:
					return ExcelDefaultableBoolean.Default;
				// Any CellFormatValue not listed above defaults to true.
				default:
					return true;
			}
		}

		/// <summary>
		/// Boxes the current value of the property named by valueToGet; any value without a case
		/// returns null.
		/// </summary>
		public object GetValue( CellFormatValue valueToGet )
		{
			switch ( valueToGet )
			{
				case CellFormatValue.Alignment:
					return this.Alignment;
				case CellFormatValue.BottomBorderColor:
					return this.BottomBorderColor;
				case CellFormatValue.BottomBorderStyle:
					return this.BottomBorderStyle;
				case CellFormatValue.FillPattern:
					return this.FillPattern;
				case CellFormatValue.FillPatternBackgroundColor:
					return this.FillPatternBackgroundColor;
				case CellFormatValue.FillPatternForegroundColor:
					return this.FillPatternForegroundColor;
				case CellFormatValue.FormatString:
					return this.FormatString;
				case CellFormatValue.Indent:
					return this.Indent;
				case CellFormatValue.LeftBorderColor:
					return this.LeftBorderColor;
				case CellFormatValue.LeftBorderStyle:
					return this.LeftBorderStyle;
				case CellFormatValue.Locked:
					return this.Locked;
				case CellFormatValue.RightBorderColor:
					return this.RightBorderColor;
				case CellFormatValue.RightBorderStyle:
					return this.RightBorderStyle;
				case CellFormatValue.Rotation:
					return this.Rotation;
				case CellFormatValue.ShrinkToFit:
					return this.ShrinkToFit;
				case CellFormatValue.Style:
					return this.Style;
				case CellFormatValue.TopBorderColor:
					return this.TopBorderColor;
				case CellFormatValue.TopBorderStyle:
					return this.TopBorderStyle;
				case CellFormatValue.VerticalAlignment:
					return this.VerticalAlignment;
				case CellFormatValue.WrapText:
					return this.WrapText;
				default:
					return null;
			}
		}

		/// <summary>
		/// For a value without a case in GetValue this compares null with the default true, so it
		/// returns false.
		/// </summary>
		public bool IsValueDefault( CellFormatValue value )
		{
			return IsValueDefault( value, this.GetValue( value ) );
		}

		/// <summary>
		/// object.Equals compares boxed values by type as well as by value:
		/// IsValueDefault(CellFormatValue.Indent, -1) is true, but passing (short)-1 or -1L gives
		/// false because those boxes are not int.
		/// </summary>
		public static bool IsValueDefault( CellFormatValue value, object testValue )
		{
			return object.Equals( testValue, GetDefaultValue( value ) );
		}

		/// <summary>
		/// Called only after a value has really changed, and only when an owner was given.
		/// </summary>
		private void OnPropertyChanged(CellFormatValue value)
		{
			if (this.owner != null)
					this.owner.OnCellFormatValueChanged(value);
		}


		/// <summary>
		/// Goes through the property setters, so the owner hears of a reset only when the value was
		/// not already the default. Values without a case are ignored.
		/// </summary>
		public void ResetValue( CellFormatValue value )
		{
			switch( value )
			{
				case CellFormatValue.Alignment:
					this.Alignment = HorizontalCellAlignment.Default;
					break;
				case CellFormatValue.BottomBorderColor:
					this.BottomBorderColor = Utilities.ColorEmpty;
					break;
				case CellFormatValue.BottomBorderStyle:
					this.BottomBorderStyle = CellBorderLineStyle.Default;
					break;
				case CellFormatValue.FillPattern:
					this.FillPattern = FillPatternStyle.Default;
					break;
				case CellFormatValue.FillPatternBackgroundColor:
					this.FillPatternBackgroundColor = Utilities.ColorEmpty;
					break;
				case CellFormatValue.FillPatternForegroundColor:
					this.FillPatternForegroundColor = Utilities.ColorEmpty;
					break;
				case CellFormatValue.FormatString:
					this.FormatString = null;
					break;
				case CellFormatValue.Indent:
					this.Indent = -1;
					break;
				case CellFormatValue.LeftBorderColor:
					this.LeftBorderColor = Utilities.ColorEmpty;
					break;
				case CellFormatValue.LeftBorderStyle:
					this.LeftBorderStyle = CellBorderLineStyle.Default;
					break;
				case CellFormatValue.Locked:
					this.Locked = ExcelDefaultableBoolean.Default; 
					break;
				case CellFormatValue.RightBorderColor:
					this.RightBorderColor = Utilities.ColorEmpty;
					break;
				case CellFormatValue.RightBorderStyle:
					this.RightBorderStyle = CellBorderLineStyle.Default;
					break;
				case CellFormatValue.Rotation:
					this.Rotation = -1;
					break;
				case CellFormatValue.ShrinkToFit:
					this.ShrinkToFit = ExcelDefaultableBoolean.Default; 
					break;
				case CellFormatValue.Style:
					this.Style = false;
					break;
				case CellFormatValue.TopBorderColor:
					this.TopBorderColor = Utilities.ColorEmpty;
					break;
				case CellFormatValue.TopBorderStyle:
					this.TopBorderStyle = CellBorderLineStyle.Default;
					break;
				case CellFormatValue.VerticalAlignment:
					this.VerticalAlignment = VerticalCellAlignment.Default;
					break;
				case CellFormatValue.WrapText:
					this.WrapText = ExcelDefaultableBoolean.Default; 
					break;
			}
		}

		/// <summary>
		/// The values are captured first because SetFormattingHelper replaces or rewrites the
		/// element without passing through the property setters, so only this comparison can tell
		/// the owner what changed.
		/// </summary>
		public void SetFormatting( IWorksheetCellFormat source )
		{
			HorizontalCellAlignment oldAlignment = Alignment;
			Color oldBottomBorderColor = BottomBorderColor;
			CellBorderLineStyle oldBottomBorderStyle = BottomBorderStyle;
			FillPatternStyle oldFillPattern = FillPattern;
			Color oldFillPatternBackgroundColor = FillPatternBackgroundColor;
			Color oldFillPatternForegroundColor = FillPatternForegroundColor;
			string oldFormatString = FormatString;
			int oldIndent = Indent;
			Color oldLeftBorderColor = LeftBorderColor;
			CellBorderLineStyle oldLeftBorderStyle = LeftBorderStyle;
			ExcelDefaultableBoolean oldLocked = Locked;
			Color oldRightBorderColor = RightBorderColor;
			CellBorderLineStyle oldRightBorderStyle = RightBorderStyle;
			int oldRotation = Rotation;
			ExcelDefaultableBoolean oldShrinkToFit = ShrinkToFit;
			bool oldStyle = Style;
			Color oldTopBorderColor = TopBorderColor;
			CellBorderLineStyle oldTopBorderStyle = TopBorderStyle;
			VerticalCellAlignment oldVerticalAlignment = VerticalAlignment;
			ExcelDefaultableBoolean oldWrapText = WrapText;
			// If the helper throws for a null source or one from another workbook, no notification
			// is raised.
			this.SetFormattingHelper( source );
			// Each value that differs from its captured copy raises one notification, in this
			// fixed order. Font is not compared, so font changes taken from the source raise none
			// here.
			if ( oldAlignment != Alignment ) this.OnPropertyChanged( CellFormatValue.Alignment );
			if ( oldBottomBorderColor != BottomBorderColor ) this.OnPropertyChanged( CellFormatValue.BottomBorderColor );
			if ( oldBottomBorderStyle != BottomBorderStyle ) this.OnPropertyChanged( CellFormatValue.BottomBorderStyle );
			if ( oldFillPattern != FillPattern ) this.OnPropertyChanged( CellFormatValue.FillPattern );
			if ( oldFillPatternBackgroundColor != FillPatternBackgroundColor ) this.OnPropertyChanged( CellFormatValue.FillPatternBackgroundColor );
			if ( oldFillPatternForegroundColor != FillPatternForegroundColor ) this.OnPropertyChanged( CellFormatValue.FillPatternForegroundColor );
			// The string operator compares contents, so an equal format string held in another
			// instance counts as unchanged.
			if ( oldFormatString != FormatString ) this.OnPropertyChanged( CellFormatValue.FormatString );
			if ( oldIndent != Indent ) this.OnPropertyChanged( CellFormatValue.Indent );
			if ( oldLeftBorderColor != LeftBorderColor ) this.OnPropertyChanged( CellFormatValue.LeftBorderColor );
			if ( oldLeftBorderStyle != LeftBorderStyle ) this.OnPropertyChanged( CellFormatValue.LeftBorderStyle );
			if ( oldLocked != Locked ) this.OnPropertyChanged( CellFormatValue.Locked );
			if ( oldRightBorderColor != RightBorderColor ) this.OnPropertyChanged( CellFormatValue.RightBorderColor );
			if ( oldRightBorderStyle != RightBorderStyle ) this.OnPropertyChanged( CellFormatValue.RightBorderStyle );
			if ( oldRotation != Rotation ) this.OnPropertyChanged( CellFormatValue.Rotation );
			if ( oldShrinkToFit != ShrinkToFit ) this.OnPropertyChanged( CellFormatValue.ShrinkToFit );
			if ( oldStyle != Style ) this.OnPropertyChanged( CellFormatValue.Style );
			if ( oldTopBorderColor != TopBorderColor ) this.OnPropertyChanged( CellFormatValue.TopBorderColor );
			if ( oldTopBorderStyle != TopBorderStyle ) this.OnPropertyChanged( CellFormatValue.TopBorderStyle );
			if ( oldVerticalAlignment != VerticalAlignment ) this.OnPropertyChanged( CellFormatValue.VerticalAlignment );
			if ( oldWrapText != WrapText ) this.OnPropertyChanged( CellFormatValue.WrapText );
		}

		/// <summary>
		/// Picks the copy method by the source's runtime type: a data element or another proxy is
		/// adopted whole through SetToElement, and any other IWorksheetCellFormat has its values
		/// copied into the current element.
		/// </summary>
		internal void SetFormattingHelper( IWorksheetCellFormat source )
		{
			// A null source is refused before any copying, so the proxy is left as it was.
			if ( source == null )
				throw new ArgumentNullException( "source", SR.GetString( "LE_ArgumentNullException_SourceFormatting" ) );
			WorksheetCellFormatData sourceData = source as WorksheetCellFormatData;
			if ( sourceData != null )
			{
				// A data element from a different workbook is refused with ArgumentException.
				if ( sourceData.Workbook != this.Workbook )
					throw new ArgumentException( SR.GetString("LE_ArgumentException_FormatFromOtherWorkbook"), "source" );

				this.SetToElement( sourceData );
			}
			else
			{
				// Checked only after the data-element test fails, so a proxy source takes this
				// branch.
				WorksheetCellFormatProxy sourceAccessor = source as WorksheetCellFormatProxy;
				if ( sourceAccessor != null )
				{
					if ( sourceAccessor.Workbook != this.Workbook )
						throw new ArgumentException( SR.GetString("LE_ArgumentException_FormatFromOtherWorkbook"), "source" );

					// A proxy source gives up its underlying Element rather than itself, after the
					// same workbook check.
					this.SetToElement( sourceAccessor.Element );
				}
				else
				{
					// This path changes the current element in place, so it uses the same
					// BeforeSet and AfterSet wrapping as the property setters.
					this.BeforeSet();
					this.Element.SetFormatting( source );
					this.AfterSet();
				}
			}
		}

		/// <summary>
		/// Unboxes value with a cast to the property's exact type, so a differently typed box, such
		/// as a long for Indent, throws InvalidCastException, and a null throws for every case
		/// except FormatString. Values without a case are ignored.
		/// </summary>
		public void SetValue( CellFormatValue valueToSet, object value )
		{
			switch ( valueToSet )
			{
				case CellFormatValue.Alignment:
					this.Alignment = (HorizontalCellAlignment)value;
					break;
				case CellFormatValue.BottomBorderColor:
					this.BottomBorderColor = (Color)value;
					break;
				case CellFormatValue.BottomBorderStyle:
					this.BottomBorderStyle = (CellBorderLineStyle)value;
					break;
				case CellFormatValue.FillPattern:
					this.FillPattern = (FillPatternStyle)value;
					break;
				case CellFormatValue.FillPatternBackgroundColor:
					this.FillPatternBackgroundColor = (Color)value;
					break;
				case CellFormatValue.FillPatternForegroundColor:
					this.FillPatternForegroundColor = (Color)value;
					break;
				case CellFormatValue.FormatString:
					this.FormatString = (string)value;
					break;
				case CellFormatValue.Indent:
					this.Indent = (int)value;
					break;
				case CellFormatValue.LeftBorderColor:
					this.LeftBorderColor = (Color)value;
					break;
				case CellFormatValue.LeftBorderStyle:
					this.LeftBorderStyle = (CellBorderLineStyle)value;
					break;
				case CellFormatValue.Locked:
					this.Locked = (ExcelDefaultableBoolean)value;
					break;
				case CellFormatValue.RightBorderColor:
					this.RightBorderColor = (Color)value;
					break;
				case CellFormatValue.RightBorderStyle:
					this.RightBorderStyle = (CellBorderLineStyle)value;
					break;
				case CellFormatValue.Rotation:
					this.Rotation = (int)value;
					break;
				case CellFormatValue.ShrinkToFit:
					this.ShrinkToFit = (ExcelDefaultableBoolean)value;
					break;
				case CellFormatValue.Style:
					this.Style = (bool)value;
					break;
				case CellFormatValue.TopBorderColor:
					this.TopBorderColor = (Color)value;
					break;
				case CellFormatValue.TopBorderStyle:
					this.TopBorderStyle = (CellBorderLineStyle)value;
					break;
				case CellFormatValue.VerticalAlignment:
					this.VerticalAlignment = (VerticalCellAlignment)value;
					break;
				case CellFormatValue.WrapText:
					this.WrapText = (ExcelDefaultableBoolean)value;
					break;
			}
		}

		/// <summary>
		/// Every setter below follows one pattern: an equal value returns without calling
		/// BeforeSet, AfterSet or the owner; otherwise the element is written between BeforeSet and
		/// AfterSet, and the owner is called afterwards.
		/// </summary>
		public HorizontalCellAlignment Alignment 
		{
			get
			{
				return this.element.Alignment;
			}
			set
			{
				// Setting the current value again does nothing at all, so it raises no
				// notification.
				if (this.element.Alignment != value)
				{
					this.BeforeSet();

					this.element.Alignment = value; 

					this.AfterSet();
					// The owner is called only after AfterSet, once the write is complete.
					this.OnPropertyChanged(CellFormatValue.Alignment);
				}
			}
		}
		/// <summary>
		/// Utilities.ColorEmpty is the value ResetValue restores for this and the other color
		/// properties.
		/// </summary>
		public Color BottomBorderColor 
		{
			get
			{
				return this.element.BottomBorderColor;
			}
			set
			{
				if (this.element.BottomBorderColor != value)
				{
					this.BeforeSet();

					this.element.BottomBorderColor = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.BottomBorderColor);
				}
			}
		}
		public CellBorderLineStyle BottomBorderStyle 
		{
			get
			{
				return this.element.BottomBorderStyle;
			}
			set
			{
				if (this.element.BottomBorderStyle != value)
				{
					this.BeforeSet();

					this.element.BottomBorderStyle = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.BottomBorderStyle);
				}
			}
		}
		public FillPatternStyle FillPattern 
		{
			get
			{
				return this.element.FillPattern;
			}
			set
			{
				if (this.element.FillPattern != value)
				{
					this.BeforeSet();

					this.element.FillPattern = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.FillPattern);
				}
			}
		}
		public Color FillPatternBackgroundColor 
		{
			get
			{
				return this.element.FillPatternBackgroundColor;
			}
			set
			{
				if (this.element.FillPatternBackgroundColor != value)
				{
					this.BeforeSet();

					this.element.FillPatternBackgroundColor = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.FillPatternBackgroundColor);
				}
			}
		}
		public Color FillPatternForegroundColor 
		{
			get
			{
				return this.element.FillPatternForegroundColor;
			}
			set
			{
				if (this.element.FillPatternForegroundColor != value)
				{
					this.BeforeSet();

					this.element.FillPatternForegroundColor = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.FillPatternForegroundColor);
				}
			}
		}

		/// <summary>
		/// Unlike the other values, the font is read through an accessor bound to this proxy rather
		/// than straight from the element.
		/// </summary>
		public IWorkbookFont Font
		{
			get
			{
				if (this.fontAccessor == null)
					this.fontAccessor = new WorkbookFontOwnerAccessor(this);

				return this.fontAccessor;
			}
		}


		/// <summary>
		/// null is the default; changing between null and any string counts as a change.
		/// </summary>
		public string FormatString 
		{
			get
			{
				return this.element.FormatString;
			}
			set
			{
				if (this.element.FormatString != value)
				{
					this.BeforeSet();

					this.element.FormatString = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.FormatString);
				}
			}
		}
		/// <summary>
		/// The setter does no range check of its own and passes any int, including the default -1,
		/// to the element.
		/// </summary>
		public int Indent 
		{
			get
			{
				return this.element.Indent;
			}
			set
			{
				if (this.element.Indent != value)
				{
					this.BeforeSet();

					this.element.Indent = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.Indent);
				}
			}
		}
		public Color LeftBorderColor 
		{
			get
			{
				return this.element.LeftBorderColor;
			}
			set
			{
				if (this.element.LeftBorderColor != value)
				{
					this.BeforeSet();

					this.element.LeftBorderColor = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.LeftBorderColor);
				}
			}
		}
		public CellBorderLineStyle LeftBorderStyle 
		{
			get
			{
				return this.element.LeftBorderStyle;
			}
			set
			{
				if (this.element.LeftBorderStyle != value)
				{
					this.BeforeSet();

					this.element.LeftBorderStyle = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.LeftBorderStyle);
				}
			}
		}
		/// <summary>
		/// The reset value is ExcelDefaultableBoolean.Default, not a plain true or false.
		/// </summary>
		public ExcelDefaultableBoolean Locked 
		{
			get
			{
				return this.element.Locked;
			}
			set
			{
				if (this.element.Locked != value)
				{
					this.BeforeSet();

					this.element.Locked = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.Locked);
				}
			}
		}
		public Color RightBorderColor 
		{
			get
			{
				return this.element.RightBorderColor;
			}
			set
			{
				if (this.element.RightBorderColor != value)
				{
					this.BeforeSet();

					this.element.RightBorderColor = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.RightBorderColor);
				}
			}
		}
		public CellBorderLineStyle RightBorderStyle 
		{
			get
			{
				return this.element.RightBorderStyle;
			}
			set
			{
				if (this.element.RightBorderStyle != value)
				{
					this.BeforeSet();

					this.element.RightBorderStyle = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.RightBorderStyle);
				}
			}
		}
		/// <summary>
		/// Like Indent, -1 is the default, and the setter passes any int to the element unchecked.
		/// </summary>
		public int Rotation 
		{
			get
			{
				return this.element.Rotation;
			}
			set
			{
				if (this.element.Rotation != value)
				{
					this.BeforeSet();

					this.element.Rotation = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.Rotation);
				}
			}
		}
		public ExcelDefaultableBoolean ShrinkToFit 
		{
			get
			{
				return this.element.ShrinkToFit;
			}
			set
			{
				if (this.element.ShrinkToFit != value)
				{
					this.BeforeSet();

					this.element.ShrinkToFit = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.ShrinkToFit);
				}
			}
		}
		/// <summary>
		/// A plain bool defaulting to false, unlike the ExcelDefaultableBoolean values such as
		/// Locked and WrapText.
		/// </summary>
		public bool Style 
		{
			get
			{
				return this.element.Style;
			}
			set
			{
				if (this.element.Style != value)
				{
					this.BeforeSet();

					this.element.Style = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.Style);
				}
			}
		}
		public Color TopBorderColor 
		{
			get
			{
				return this.element.TopBorderColor;
			}
			set
			{
				if (this.element.TopBorderColor != value)
				{
					this.BeforeSet();

					this.element.TopBorderColor = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.TopBorderColor);
				}
			}
		}

		public CellBorderLineStyle TopBorderStyle 
		{
			get
			{
				return this.element.TopBorderStyle;
			}
			set
			{
				if (this.element.TopBorderStyle != value)
				{
					this.BeforeSet();

					this.element.TopBorderStyle = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.TopBorderStyle);
				}
			}
		}
		public VerticalCellAlignment VerticalAlignment 
		{
			get
			{
				return this.element.VerticalAlignment;
			}
			set
			{
				if (this.element.VerticalAlignment != value)
				{
					this.BeforeSet();

					this.element.VerticalAlignment = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.VerticalAlignment);
				}
			}
		}
		public ExcelDefaultableBoolean WrapText 
		{
			get
			{
				return this.element.WrapText;
			}
			set
			{
				if (this.element.WrapText != value)
				{
					this.BeforeSet();

					this.element.WrapText = value; 

					this.AfterSet();
					this.OnPropertyChanged(CellFormatValue.WrapText);
				}
			}
		}
	}
}
