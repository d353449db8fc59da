// Stand-in for the UltraChart resource plumbing that part 004 (Infragistics' own TreeMapChartAppearance and
// TitleAppearanceCollection source) builds on: chart-type appearance base, label style, paint element
// collection, the owning chart component, and the design-time attributes.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Shared.Styles;

namespace Infragistics.UltraChart.Core.Layout
{
    /// <summary>How a tree map lays out its cells.</summary>
    public enum TreeMapType { Rectangular, Circular }
}

namespace Infragistics.UltraChart.Shared.Serializers
{
    public enum PersistenceMode { Attribute, InnerProperty, InnerDefaultProperty, EncodedInnerDefaultProperty }

    /// <summary>How a property is written when a chart is saved (design-time marker).</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public sealed class PersistenceModeAttribute : Attribute
    {
        public PersistenceModeAttribute(PersistenceMode mode) { Mode = mode; }
        public PersistenceMode Mode { get; }
    }
}

namespace Infragistics.UltraChart.Resources
{
    /// <summary>The chart an appearance object belongs to; it redraws when the appearance changes.</summary>
    public interface IChartComponent
    {
        void Invalidate();
    }

    /// <summary>A property description given by resource key (the key is shown as is).</summary>
    [AttributeUsage(AttributeTargets.All)]
    public sealed class LocalizedDescriptionAttribute : DescriptionAttribute
    {
        public LocalizedDescriptionAttribute(string resourceKey) : base(resourceKey) { }
    }
}

namespace Infragistics.UltraChart.Resources.Appearance
{
    /// <summary>Base of the per-chart-type settings: knows its chart and asks it to redraw on change.</summary>
    public abstract class ChartTypeAppearance
    {
        protected ChartTypeAppearance(IChartComponent component) { ChartComponent = component; }
        public IChartComponent ChartComponent { get; private set; }
        public virtual void SetComponent(IChartComponent component) => ChartComponent = component;
        public abstract bool ShouldSerialize();

        /// <summary>Tells the chart that a setting changed, so it redraws.</summary>
        protected void UpdateAll(bool resetData, bool invalidate)
        {
            if (invalidate) ChartComponent?.Invalidate();
        }

        protected static void ValidatePropertyInt(string name, int value, int min, int max)
        {
            if (value < min || value > max) throw new ArgumentOutOfRangeException(name, value, name + " must be from " + min + " to " + max + ".");
        }
    }

    /// <summary>Font, colour, alignment and orientation of chart labels.</summary>
    public class LabelStyle
    {
        /// <param name="options">Three switches the callers pass in order; kept and compared, not otherwise read.</param>
        public LabelStyle(Font font, Color fontColor, bool option1, bool option2, bool option3, StringAlignment horizontalAlign, StringAlignment verticalAlign, TextOrientation orientation)
        {
            Font = font; FontColor = fontColor; Options = new[] { option1, option2, option3 };
            HorizontalAlign = horizontalAlign; VerticalAlign = verticalAlign; Orientation = orientation;
        }
        public Font Font { get; set; }
        public Color FontColor { get; set; }
        internal bool[] Options;
        public StringAlignment HorizontalAlign { get; set; }
        public StringAlignment VerticalAlign { get; set; }
        public TextOrientation Orientation { get; set; }
        internal IChartComponent Component;
        public void SetComponent(IChartComponent component) => Component = component;
        public LabelStyle Clone() => new LabelStyle(Font, FontColor, Options[0], Options[1], Options[2], HorizontalAlign, VerticalAlign, Orientation) { Component = Component };
        public bool Match(LabelStyle other) => other != null && Equals(other.Font, Font) && other.FontColor == FontColor && other.Options[0] == Options[0] && other.Options[1] == Options[1]
            && other.Options[2] == Options[2] && other.HorizontalAlign == HorizontalAlign && other.VerticalAlign == VerticalAlign && other.Orientation == Orientation;
    }

    /// <summary>Paint elements of a chart, handed the chart they belong to.</summary>
    public class PaintElementCollection : CollectionBase
    {
        public PaintElementCollection(IChartComponent component) { ChartComponent = component; }
        private IChartComponent _component;
        public IChartComponent ChartComponent
        {
            get => _component;
            set { _component = value; foreach (PaintElement pe in InnerList) pe?.SetComponent(value); }
        }
        public int Add(PaintElement pe) { pe?.SetComponent(_component); return List.Add(pe); }
        public PaintElement this[int index] => (PaintElement)List[index];
    }

    /// <summary>Shows a paint element's settings as expandable properties.</summary>
    public class PaintElementConverter : ExpandableObjectConverter { }
}
