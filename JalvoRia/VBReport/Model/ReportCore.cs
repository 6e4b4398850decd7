namespace JalvoRia.VBReport
{
	/// <summary>
	/// What the .xls and .xlsx engines (XlsCore, XlsxCore) share: the Document's core check word they are
	/// built with (a core made with another word is not valid: its members return at once), the result of
	/// the last call and the settings of the work files and variable names.
	/// </summary>
	public abstract class ReportCore
	{
		private const int checkWord = 800912677;

		private readonly int coreCheckWord;
		private protected bool disposed;
		private protected ErrorNo errorNo;
		private protected string temporaryPath;
		private protected VarNameMode varNameMode;
		private protected VarInsertMode varInsertMode;

		private protected ReportCore(int word, ErrorNo firstError)
		{
			coreCheckWord = word;
			errorNo = firstError;
		}

		private protected bool IsValid()
		{
			return coreCheckWord == checkWord && !disposed;
		}

		public ErrorNo ErrorNo
		{
			get { return errorNo; }
		}

		public string TemporaryPath
		{
			get { return temporaryPath; }
			set { temporaryPath = value; }
		}

		public VarNameMode VarNameMode
		{
			get { return varNameMode; }
			set { varNameMode = value; }
		}

		public VarInsertMode VarInsertMode
		{
			get { return varInsertMode; }
			set { varInsertMode = value; }
		}
	}
}
