namespace JalvoRia.VBReport
{
	/// <summary>Result codes of the report library. Normal (0) is success.</summary>
	public enum ErrorNo
	{
		Normal = 0,
		NoError = 0,
		Work = -1,
		Io = -2,
		NotOpen = -3,
		SheetNo = -4,
		Write = -5,
		Action = -6,
		DataKind = -7,
		ErrorValue = -8,
		Combo = -9,
		Clear = -10,
		Copy = -11,
		PasteSize = -12,
		Insert = -13,
		Delete = -14,
		Length = -15,
		Locate = -16,
		Attr = -17,
		Param = -18,
		NoData = -19,
		EndOfData = -20,
		VarPoint = -21,
		BreakCount = -22,
		Memory = -23,
		MemoryPos = -24,
		SystemError = -25,
		FunctionError = -26,
		DupOpen = -27,
		NotExcel = -28,
		ExcelOpen = -29,
		OpenClose = -30,
		NotSheet = -31,
		NotPrinter = -32,
		Cancel = -33,
		Abort = -34,
		NotVariable = -35,
		PrintStop = -36,
		PrintAbort = -37,
		FileType = -38,
		NowPrint = -39,
		RepeatNext = -40,
		InRepeatNext = -41,
		Version = -42,
		SaveStream = -43,
		SaveDelete = -44,
		Start = -45,
		Create = -46,
		TempCreate = -47,
		TempOpen = -48,
		Stream = -49,
		Protect = -50,
		Double = -51,
		PathLength = -52,
		PathInfo = -53,
		EmbedFile = -54,
		DocumentError = -55,
		ReportingError = -56,
		NC = -57,
		NCSheetEntry = -58,
		CannotPrint = -59,
		PrintCanceled = -60,
		UserCanceled = -61,
		ExcelCannotWrite = -62,
		ExcelNotInstalled = -63,
		ExcelNotReady = -64,
		ExcelOldVersionNotSave = -65,
	}

	/// <summary>How a report is made (the program's ReportFile, None, Speed; the library's others).</summary>
	public enum ReportMode
	{
		None = 0,
		ReportFile,
		Speed,
		Independency,
		Overwrite,
		Book,
		Sheet,
	}

	/// <summary>Workbook format of a report: Normal follows the template.</summary>
	public enum ExcelFileType
	{
		Normal = 0,
		Xls,
		Ex2007_10,
	}

	/// <summary>Where a Document keeps its work data: a file of its own, or memory.</summary>
	public enum StreamMode
	{
		Independency = 0,
		streaming,
	}

	public enum ReportType
	{
		None = 0,
		Create,
	}

	public enum ViewMode
	{
		Normal = 0,
	}

	public enum FormatFileName
	{
		None = 0,
	}

	/// <summary>Shape fill kinds (ShapeFill.style low bits).</summary>
	public enum FillType
	{
		Solid = 0,
		Pattern = 1,
		Texture = 2,
		Gradation = 4,
		None = 5,
	}

	/// <summary>How variable-name cells are replaced (flags).</summary>
	[System.Flags]
	public enum VarInsertMode
	{
		PrintOnly = 0,
		FreeAreaPrintAfter = 1,
		FreeAreaViewAfter = 2,
	}

	public enum VarNameMode
	{
		Normal = 0,
		IndependenceWithArea,
	}

	/// <summary>Kinds of text in TextInfo.type and CellData.type (0 blank, 1 text, 2/3 number).</summary>
	public enum TextType
	{
		String = 1,
		Number = 2,
		DateTime = 4,
		Time = 5,
	}
}
