namespace JalvoRia.VBReport
{
	/// <summary>What the viewer's save button does (None: the viewer asks for the kind).</summary>
	public enum SaveKind
	{
		None = 0,
	}

	/// <summary>Format of a workbook saved by ViewerControl.SaveAs.</summary>
	public enum ExcelVersion
	{
		ver2003 = 0,
	}

	/// <summary>Frame drawn around the pages in the viewer.</summary>
	public enum ReportFrame
	{
		None = 0,
	}

	/// <summary>Font style of a cell (Attr.FontStyle).</summary>
	[System.Flags]
	public enum FontStyle
	{
		Normal = 0,
		Bold = 1,
	}

	/// <summary>Paper orientation (Page.Attr.Size).</summary>
	public enum PageOrientation
	{
		Portrait = 1,
		Landscape = 2,
	}

	/// <summary>Centring of the printed page on the paper (Page.Attr.Center).</summary>
	[System.Flags]
	public enum PageCenter
	{
		None = 0,
		Horizontal = 1,
		Vertical = 2,
	}

	/// <summary>Colours of the Excel palette (palette index).</summary>
	public enum xlColor
	{
		Black = 8,
		Red = 10,
	}

	/// <summary>Which lines Attr.Box draws: Ltc, the lattice, every edge of each cell.</summary>
	public enum BoxType
	{
		Ltc = 0,
	}

	/// <summary>Line style of Attr.Box.</summary>
	public enum BorderStyle
	{
		None = 0,
		Thin = 1,
	}
}
