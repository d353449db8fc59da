using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;

// UltraChart Resources
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;

// UltraChart Core
using Infragistics.UltraChart.Core;
using Infragistics.UltraChart.Core.Layout;
using Infragistics.UltraChart.Shared.Serializers;

// UltraChart Shared
using Infragistics.UltraChart.Shared.Styles;

using Infragistics.Win.UltraWinChart;

namespace Infragistics.UltraChart.Resources.Appearance
{
	/// <summary>
	/// TreeMapChartAppearance controls the appearance of TreeMaps
	/// </summary>
	public class TreeMapChartAppearance : ChartTypeAppearance
	{

		#region Constants

		private const int DEFAULT_MARGIN = 6;
		internal static readonly int[] DEFAULT_INDEXORDER = null;
		internal const int DEFAULT_SIZEVALUEINDEX = -1;
		private const string DEFAULT_SIZEVALUELABEL = "SIZE_LABEL";
		internal const int DEFAULT_COLORVALUEINDEX = -1;
		private const string DEFAULT_COLORVALUELABEL = "COLOR_LABEL";
		private const bool DEFAULT_DISABLECOLORVALUES = false;
		/// <summary>
		/// Shared template; the constructor clones it so instances do not mutate this default.
		/// </summary>
		private static readonly LabelStyle DEFAULT_LABELSTYLE = new LabelStyle(new System.Drawing.Font("Microsoft Sans Serif", 7.8f), Color.Black, false, true, false, StringAlignment.Near, StringAlignment.Near, TextOrientation.Horizontal);
		private const TreeMapType DEFAULT_TREEMAPTYPE = TreeMapType.Rectangular;
		private static readonly Color DEFAULT_BORDERCOLOR = Color.Gray;
		private const int DEFAULT_BORDERWIDTH = 1;
		private const bool DEFAULT_SHOWLABELS = true;
		private const bool DEFAULT_SHOWCOLORINTERVALAXIS = true;
		private const bool DEFAULT_USELEAFPE = false;
		private static readonly PaintElement DEFAULT_LEAFPE = new PaintElement(Color.Silver, Color.Gold, GradientStyle.HorizontalBump);
		private const double DEFAULT_ROTATION = 45;
		private const string DEFAULT_CHARTTITLE = "";
		#endregion COnstants

		#region Nested Classes

		/// <summary>
		/// A value range mapped to a colour range; values inside are blended between StartColor and
		/// EndColor.
		/// </summary>
		public class ColorInterval
		{
			public ColorInterval(double sValue, Color sColor, double eValue, Color eColor)
			{
				// This overload reorders reversed bounds, while the labelled overload throws, so
				// StartValue <= EndValue holds after either constructor.
				if (eValue < sValue)
				{
					double swap = eValue;
					eValue = sValue;
					sValue = swap;
				}
				this.StartValue = sValue;
				this.StartColor = sColor;
				this.EndValue = eValue;
				this.EndColor = eColor;
				this.CustomLabel = null;
			}
			public ColorInterval(double sValue, Color sColor, double eValue, Color eColor, string customLabel)
			{
				if (eValue < sValue)
				{
					throw new ArgumentException("ColorInterval Start Value must be <= End Value.");
				}
				this.StartValue = sValue;
				this.StartColor = sColor;
				this.EndValue = eValue;
				this.EndColor = eColor;
				this.CustomLabel = customLabel;
			}
			public double StartValue;
			public Color StartColor;
			public double EndValue;
			public Color EndColor;
			public string CustomLabel;
			/// <summary>
			/// Range is half-open [StartValue, EndValue), except that a single-point interval
			/// (Start == End) still matches its own value through the equality check.
			/// </summary>
			public bool Contains(double value)
			{
				if (value == this.StartValue)
				{
					return true;
				}
				if (this.StartValue <= value && value < this.EndValue)
				{
					return true;
				}
				return false;
			}
		}
		#endregion Nested Classes

		public TreeMapChartAppearance() : this(null)
		{
		}

		public TreeMapChartAppearance(IChartComponent component) : base(component)
		{
			// Clone so edits to this instance's label style and leaf paint do not change the
			// static defaults shared by all instances.
			this._labelStyle = DEFAULT_LABELSTYLE.Clone();
			this.LabelStyle.SetComponent(component);
			this._PE = new PaintElementCollection(component);

			this._leafPE = DEFAULT_LEAFPE.Clone();
			this.StaticLeafPE.SetComponent(component);
		}

		#region Data members

		/// <summary>
		/// Field starts at DEFAULT_MARGIN, the DefaultValue on Margin;
		/// ShouldSerializeMargin and Reset use the constant.
		/// </summary>
		private int _margin = DEFAULT_MARGIN;
		private int[] _indexOrder = DEFAULT_INDEXORDER;
		private LabelStyle _labelStyle = DEFAULT_LABELSTYLE;
		private int _sizeValueIndex = DEFAULT_SIZEVALUEINDEX;
		private string _sizeValueLabel = DEFAULT_SIZEVALUELABEL;
		private int _colorValueIndex = DEFAULT_COLORVALUEINDEX;
		internal ArrayList _colorIntervals = new ArrayList();
		private string _colorValueLabel = DEFAULT_COLORVALUELABEL;
		private TreeMapType _treeMapType = DEFAULT_TREEMAPTYPE;
		private Color _borderColor = DEFAULT_BORDERCOLOR;
		private int _borderWidth = DEFAULT_BORDERWIDTH;
		private PaintElementCollection _PE;
		private PaintElement _leafPE;
		private bool _showLabels = DEFAULT_SHOWLABELS;
		private bool _showColorIntervalAxis = DEFAULT_SHOWCOLORINTERVALAXIS;
		private bool _useLeafPE = DEFAULT_USELEAFPE;
		private double _rotation = DEFAULT_ROTATION;
		private string _chartTitle = DEFAULT_CHARTTITLE;
		private bool _disableColorValues = DEFAULT_DISABLECOLORVALUES;
		private bool _ShowHeadersForUnlabeledPoints = true;

		#endregion // Data members

		#region Properties

		/// <summary>
		/// Margin, in Pixles between TreeMap rectangles.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_Margin"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_MARGIN),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		PersistenceMode(PersistenceMode.InnerProperty)
		]
		public int Margin
		{
			get
			{
				return this._margin;
			}
			set
			{
				// Accepts 0 to 100 inclusive.
				ValidatePropertyInt("Margin", value, 0, 100);
				this._margin = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Specifies the order in which the labels are displayed in each cell of the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_IndexOrder"),
		NotifyParentProperty(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		PersistenceMode(PersistenceMode.InnerProperty)
		]
		public int[] IndexOrder
		{
			get
			{
				return this._indexOrder;
			}
			set
			{
				this._indexOrder = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Specifies the appearance of labels in each cell of the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_LabelStyle"),
		NotifyParentProperty(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceMode(PersistenceMode.InnerProperty)
		]
		public LabelStyle LabelStyle
		{
			get
			{
				return this._labelStyle;
			}
			set
			{
				this._labelStyle = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Contains the index of the ValuesColumn column used to customize the size of each cell in the treemap. 
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_SizeValueIndex"),
		NotifyParentProperty(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		DefaultValue(DEFAULT_SIZEVALUEINDEX),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public int SizeValueIndex
		{
			get
			{
				return this._sizeValueIndex;
			}
			set
			{
				this._sizeValueIndex = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Contains the label of the ValuesColumn column used to customize the size of each cell in the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_SizeValueLabel"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_SIZEVALUELABEL),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public string SizeValueLabel
		{
			get
			{
				return this._sizeValueLabel;
			}
			set
			{
				this._sizeValueLabel = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Contains the index of the ValuesColumn column used to customize the color of each cell in the treemap. 
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_ColorValueIndex"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_COLORVALUEINDEX),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public int ColorValueIndex
		{
			get
			{
				return this._colorValueIndex;
			}
			set
			{
				this._colorValueIndex = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Contains the label of the ValuesColumn column used to customize the color of each cell in the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_ColorValueLabel"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_COLORVALUELABEL),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public string ColorValueLabel
		{
			get
			{
				return this._colorValueLabel;
			}
			set
			{
				this._colorValueLabel = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Contains the type of the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_TreeMapType"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_TREEMAPTYPE),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public TreeMapType TreeMapType
		{
			get
			{
				return this._treeMapType;
			}
			set
			{
				this._treeMapType = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Collection of PaintElements that are used to paint the cells of the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_PEs"),
		NotifyParentProperty(true),
		Editor("Infragistics.UltraChart.Resources.Editor.PaintElementCollectionEditor, Pelvalio.Win.UltraChart.v10.2.Design, Version=10.2.20102.1004, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor)),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceMode(PersistenceMode.InnerProperty)
		]
		public PaintElementCollection PEs
		{
			get
			{
				return this._PE;
			}
		}

		/// <summary>
		/// Contains the Color of the border on each cell of the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_BorderColor"),
		NotifyParentProperty(true),
		DefaultValue(typeof(Color), "Gray"),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public Color BorderColor
		{
			get
			{
				return this._borderColor;
			}
			set
			{
				this._borderColor = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Contains the Width, in pixels, of the border on each cell of the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_BorderWidth"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_BORDERWIDTH),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public int BorderWidth
		{
			get
			{
				return this._borderWidth;
			}
			set
			{
				this._borderWidth = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// PaintElement applied to the final cells of the tree.
		/// </summary>
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		LocalizedDescription("SR_TreeMapChartAppearance_LeafPE"),
		NotifyParentProperty(true),
		TypeConverter(typeof(PaintElementConverter)),
		PersistenceMode(PersistenceMode.InnerProperty)
		]
		public PaintElement StaticLeafPE
		{
			get
			{
				return this._leafPE;
			}
			set
			{
				this._leafPE = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Whether or not to display labels in the cells of the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_ShowLabels"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_SHOWLABELS),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public bool ShowLabels
		{
			get
			{
				return this._showLabels;
			}
			set
			{
				this._showLabels = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Whether or not to display the ColorInterval axis.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_ShowColorIntervalAxis"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_SHOWCOLORINTERVALAXIS),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public bool ShowColorIntervalAxis
		{
			get
			{
				return this._showColorIntervalAxis;
			}
			set
			{
				this._showColorIntervalAxis = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Whether or not to use the LeafPE for cells of the treemap, or to evaluate the PEs.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_UseStaticLeafPE"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_USELEAFPE),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public bool UseStaticLeafPE
		{
			get
			{
				return this._useLeafPE;
			}
			set
			{
				this._useLeafPE = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Contains the rotation, in Degrees, of the treemap.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_Rotation"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_ROTATION),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public double Rotation
		{
			get
			{
				return this._rotation;
			}
			set
			{
				this._rotation = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Contains a title for the chart that is separate from the eventual ChartTitle.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_ChartTitle"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_CHARTTITLE),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public string ChartTitle
		{
			get
			{
				return this._chartTitle;
			}
			set
			{
				this._chartTitle = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Disables all color value assignments.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_DisableColorValues"),
		NotifyParentProperty(true),
		DefaultValue(DEFAULT_DISABLECOLORVALUES),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public bool DisableColorValues
		{
			get
			{
				return this._disableColorValues;
			}
			set
			{
				this._disableColorValues = value;
				UpdateAll(false, true);
			}
		}

		/// <summary>
		/// Whether or not to display grouping labels on TreeMaps that are missing the index value.
		/// </summary>
		[
		LocalizedDescription("SR_TreeMapChartAppearance_ShowHeadersForUnlabeledPoints"),
		NotifyParentProperty(true),
		DefaultValue(true),
		PersistenceMode(PersistenceMode.Attribute)
		]
		public bool ShowHeadersForUnlabeledPoints
		{
			get
			{
				return this._ShowHeadersForUnlabeledPoints;
			}
			set
			{
				this._ShowHeadersForUnlabeledPoints = value;
			}
		}
		
		#endregion // Properties

		#region Color Interval Methods

		// Add a color interval
		public void AddColorInterval(double StartValue, Color StartColor, double EndValue, Color EndColor)
		{
			ColorInterval ci = new ColorInterval(StartValue, StartColor, EndValue, EndColor);
			_colorIntervals.Add(ci);
			this.UpdateAll(false, true);
		}

		// Add a color value
		public void AddColorValue(double Value, Color ValueColor)
		{
			// A single value is stored as a zero-width interval with one colour; Contains matches
			// it by equality.
			ColorInterval ci = new ColorInterval(Value, ValueColor, Value, ValueColor);
			_colorIntervals.Add(ci);
			this.UpdateAll(false, true);
		}

		// Clear the color Intervals
		public void ClearColorIntervals()
		{
			this._colorIntervals.Clear();
			this.UpdateAll(false, true);
		}

		/// <summary>
		/// Scans newest to oldest, so when intervals overlap the last added one that contains the
		/// value wins. If none contains it, the nearest interval below (largest EndValue &lt;=
		/// value) is preferred, else the nearest one above (smallest StartValue &gt; value).
		/// Example: intervals [0,10) and [20,30), value 15 gives [0,10); value -5 gives [0,10) as
		/// next bigger.
		/// </summary>
		private ColorInterval _getColorIntervalForValue(double value)
		{
			ColorInterval rtnColor = null;
			ColorInterval nextBigger = null;
			for (int i = this._colorIntervals.Count - 1; i >= 0; i--)
			{
				ColorInterval org = (ColorInterval)this._colorIntervals[i];
				if (org.Contains(value))
				{
					return org;
				}
				else if (org.EndValue <= value)
				{
					// Strict greater-than keeps the first found, that is the most recently added,
					// among ties.
					if (rtnColor == null || (org.EndValue > rtnColor.EndValue))
					{
						rtnColor = org;
					}
				}
				else if (org.StartValue > value)
				{
					if (nextBigger == null || (org.StartValue < nextBigger.StartValue))
					{
						nextBigger = org;
					}
				}
			}
			if (rtnColor != null)
			{
				return rtnColor;
			}
			if (nextBigger != null)
			{
				return nextBigger;
			}
			return null;
		}

		// Return the color for a given value
		internal Color GetColorForValue(double value)
		{
			// Color.Empty signals "no mapping" to callers, both for no intervals and for no match.
			if (this._colorIntervals.Count == 0)
			{
				return Color.Empty;
			}
			ColorInterval ci = this._getColorIntervalForValue(value);
			if (ci == null)
			{
				return Color.Empty;
			}
			return GetColorForValueAndInterval(value, ci);
		}

		internal Color GetColorForValueAndInterval(double value, ColorInterval interval)
		{
			double s_value = interval.StartValue;
			double e_value = interval.EndValue;
			if (e_value < s_value)
			{
				return Color.Empty;
			}

			// Equal colours short-circuit; this also covers single-value intervals and avoids
			// dividing by a zero-width range.
			if (interval.StartColor == interval.EndColor)
			{
				return interval.StartColor;
			}

			// Values outside the interval, reached via the nearest-interval fallback, clamp to the
			// end colour. When Start == End with differing colours, value <= start or >= end
			// always holds, so the division below is never by zero.
			if (value <= s_value)
			{
				return interval.StartColor;
			}
			else if (value >= e_value)
			{
				return interval.EndColor;
			}


			double value_lerp = value;

			System.Double sr = Convert.ToDouble(interval.StartColor.R);
			System.Double er = Convert.ToDouble(interval.EndColor.R);
			System.Double sg = Convert.ToDouble(interval.StartColor.G);
			System.Double eg = Convert.ToDouble(interval.EndColor.G);
			System.Double sb = Convert.ToDouble(interval.StartColor.B);
			System.Double eb = Convert.ToDouble(interval.EndColor.B);

			// Shift to a zero origin so lerp is the fraction along the range. Example: range
			// 10..20, value 15 gives lerp 0.5; red 0 to 200 gives 100.
			e_value -= s_value;
			value_lerp -= s_value;
			s_value -= s_value;

			double lerp = value_lerp / e_value;

			double red_interprotate = sr + ((er - sr) * lerp);
			double green_interprotate = sg + ((eg - sg) * lerp);
			double blue_interprotate = sb + ((eb - sb) * lerp);

			// Alpha is dropped: the result is always opaque regardless of the interval colours.
			// Convert.ToInt32 rounds half to even.
			return System.Drawing.Color.FromArgb(Convert.ToInt32(red_interprotate), Convert.ToInt32(green_interprotate), Convert.ToInt32(blue_interprotate));
		}

		#endregion // Color Interval Methods

		#region Should Serialize Tree Map
		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeBorderColor ( )
		{
			return this.BorderColor != DEFAULT_BORDERCOLOR;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeBorderWidth ( )
		{
			return this.BorderWidth != DEFAULT_BORDERWIDTH;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeColorIntervals ( )
		{
			// Only whether intervals exist is checked, not their contents.
			return _colorIntervals.Count > 0;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeColorValueLabel()
		{
			// Persistence of the label is keyed on the index, so a custom ColorValueLabel with the
			// default index is not serialized.
			return this.ColorValueIndex != DEFAULT_COLORVALUEINDEX;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeLabelIndex ( )
		{
			// Reference comparison against null: any assigned array, even empty, counts as
			// non-default.
			return this.IndexOrder != DEFAULT_INDEXORDER;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeLabelStyle ( )
		{
			return this.LabelStyle != null && this.LabelStyle.Match(DEFAULT_LABELSTYLE) == false;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeStaticLeafPE ( )
		{
			return this.StaticLeafPE != null && this.StaticLeafPE.Match(DEFAULT_LEAFPE) == false;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeMargin ( )
		{
			return this.Margin != DEFAULT_MARGIN;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializePEs ( )
		{
			return this.PEs.Count > 0;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeRotation ( )
		{
			return this.Rotation != DEFAULT_ROTATION;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeShowColorIntervalAxis ( )
		{
			return this.ShowColorIntervalAxis != DEFAULT_SHOWCOLORINTERVALAXIS;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeShowLabels ( )
		{
			return this.ShowLabels != DEFAULT_SHOWLABELS;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeSizeValueLabel()
		{
			// Like ColorValueLabel, keyed on the index rather than the label text.
			return this.SizeValueIndex != DEFAULT_SIZEVALUEINDEX;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeTreeMapType ( )
		{
			return this.TreeMapType != DEFAULT_TREEMAPTYPE;
		}

		
		/// <summary>
		/// Returns whether or not this ChartTypeAppearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual	bool ShouldSerializeUseLeafPE ( )
		{
			return this.UseStaticLeafPE != DEFAULT_USELEAFPE;
		}

		#endregion // Should Serialize Tree Map
		#region ChartTypeAppearance methods

		/// <summary>
		/// Returns whether or not this ChartTypeAppearance object should be serialized. 
		/// </summary>
		/// <returns>False if this ChartTypeAppearance has all default values; otherwise true.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override bool ShouldSerialize()
		{
			// ChartTitle, DisableColorValues and ShowHeadersForUnlabeledPoints are not part of
			// this check.
			return this.ShouldSerializeBorderColor() ||	this.ShouldSerializeBorderWidth() || this.ShouldSerializeColorIntervals() || this.ShouldSerializeColorValueLabel() || this.ShouldSerializeLabelStyle() || this.ShouldSerializeLabelIndex() || this.ShouldSerializeStaticLeafPE() || this.ShouldSerializeMargin() || this.ShouldSerializePEs()||			this.ShouldSerializeRotation()||this.ShouldSerializeShowColorIntervalAxis() || this.ShouldSerializeShowLabels() || this.ShouldSerializeSizeValueLabel() || this.ShouldSerializeTreeMapType() || this.ShouldSerializeUseLeafPE();
		}

		/// <summary>
		/// Resets this ChartTypeAppearance to all default values.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void Reset ( )
		{
			this.BorderColor = DEFAULT_BORDERCOLOR;
			this.BorderWidth = DEFAULT_BORDERWIDTH;
			// Replaces the list directly and triggers no update itself; later setters call
			// UpdateAll. ChartTitle, label texts, DisableColorValues and
			// ShowHeadersForUnlabeledPoints are left unchanged.
			this._colorIntervals = new ArrayList();
			this.ColorValueIndex = DEFAULT_COLORVALUEINDEX;
			// Assigns clones of the shared static defaults, so later edits to LabelStyle or
			// StaticLeafPE after Reset do not modify the defaults every instance compares against.
			this.LabelStyle = DEFAULT_LABELSTYLE.Clone();
			this.IndexOrder = DEFAULT_INDEXORDER;
			this.StaticLeafPE = DEFAULT_LEAFPE.Clone();
			this.Margin = DEFAULT_MARGIN;
			this.PEs.Clear();
			this.Rotation = DEFAULT_ROTATION;
			this.ShowColorIntervalAxis = DEFAULT_SHOWCOLORINTERVALAXIS;
			this.ShowLabels = DEFAULT_SHOWLABELS;
			this.SizeValueIndex = DEFAULT_SIZEVALUEINDEX;
			this.TreeMapType = DEFAULT_TREEMAPTYPE;
			this.UseStaticLeafPE = DEFAULT_USELEAFPE;
		}

		/// <summary>
		/// Passes the reference of the ChartComponent to the appropriate sub-objects.
		/// </summary>
		/// <param name="component">The ChartCompontent this object serializer is applied to.</param>
		public override void SetComponent(IChartComponent component)
		{
			// Base first, then propagate to owned sub-objects so they all report to the same
			// component.
			base.SetComponent(component);
			this.PEs.ChartComponent = component;
			if (this.LabelStyle != null)
			{
				this.LabelStyle.SetComponent(component);
			}
			if (this.StaticLeafPE != null)
			{
				this.StaticLeafPE.SetComponent(component);
			}
		}
		#endregion // ChartTypeAppearance methods
	}
}
