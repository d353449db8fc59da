// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid): the enumerations the suite's grids use.
using System;

namespace C1.Win.C1FlexGrid
{
    public enum AggregateEnum { None, Clear, Sum, Percent, Count, Average, Max, Min }
    /// <summary>The numbers are those the callers cast: 5 on grids merging their header rows, 12 on outline (tree) grids.</summary>
    public enum AllowMergingEnum { None = 0, RestrictAll = 4, FixedOnly = 5, Custom = 7, Nodes = 12 }
    public enum AllowSortingEnum { None, SingleColumn, MultiColumn }
    public enum AllowDraggingEnum { None, Columns }
    [Flags] public enum AutoSizeFlags { None = 0, SameSize = 1, IgnoreHidden = 2, IgnoreMerged = 4 }
    public enum CellStyleEnum { Normal, Alternate, Fixed, Highlight, Focus, EmptyArea, Subtotal0, Subtotal1, Subtotal2, Subtotal3, Subtotal4, Subtotal5 }
    public enum CheckEnum { None, Checked, Unchecked }
    public enum DrawModeEnum { Normal, OwnerDraw }
    [Flags] public enum FileFlags { None = 0, IncludeFixedCells = 1, AsDisplayed = 2, VisibleOnly = 4 }
    /// <summary>
    /// This stub defines only TextComma, while the library's FileFormatEnum also has other formats,
    /// such as tab-separated text.
    /// </summary>
    public enum FileFormatEnum { TextComma }
    public enum KeyActionEnum { None, MoveAcrossOut }
    public enum NodeMoveEnum { ChildOf }
    [Flags] public enum PrintGridFlags { None = 0, FitToPageWidth = 1, ShowPreviewDialog = 2, ShowPrintDialog = 4 }
    public enum SelectionModeEnum { Default, Cell, CellRange, Row }
    [Flags] public enum SortFlags { None = 0, Ascending = 1, Descending = 2 }
    public enum SubtotalPositionEnum { AboveData, BelowData }
    public enum TextAlignEnum { LeftCenter, CenterCenter, RightCenter, GeneralCenter }
    public enum ImageAlignEnum { LeftCenter, CenterCenter }
    [Flags] public enum TreeStyleFlags { None = 0, Lines = 1, Symbols = 2, Leaf = 8, Simple = Lines | Symbols, Complete = Simple | 4, SimpleLeaf = Simple | Leaf, CompleteLeaf = Complete | Leaf }
    public enum VisualStyle { Custom, Office2007Blue }
}

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
    public enum BorderStyleEnum { None, FixedSingle, Fixed3D, XpThemes }
}
