/*
 * Supplies fixed Japanese message text, one static read-only property per error condition. Each
 * getter returns a string literal, so the text never changes with culture and no resource lookup
 * takes place. To change a message, edit its literal here.
 */
namespace JalvoRia.VBReport.Properties
{
	/// <summary>Messages of the report library's error codes.</summary>
	internal static class Resources
	{
		/// <summary>
		/// The properties are in alphabetical order of name, not grouped by meaning, so a new
		/// message goes into its alphabetical slot.
		/// </summary>
		internal static string Action { get { return "この操作は実行できません。"; } }
		internal static string Attr { get { return "セル属性の指定が正しくありません。"; } }
		internal static string BreakCount { get { return "改ページの数が上限を超えました。"; } }
		internal static string CannotOpen { get { return "作業ファイルを開けません。"; } }
		internal static string Clear { get { return "クリアできませんでした。"; } }
		internal static string ComboFile { get { return "ファイルの組み合わせが正しくありません。"; } }
		internal static string Copy { get { return "コピーできませんでした。"; } }
		internal static string Create { get { return "ファイルを作成できません。"; } }
		internal static string DataKind { get { return "データの種類が正しくありません。"; } }
		internal static string Delete { get { return "削除できませんでした。"; } }
		internal static string Document { get { return "ドキュメントが正しくありません。"; } }
		internal static string DupOpen { get { return "ファイルはすでに開かれています。"; } }
		internal static string EmbedFile { get { return "埋め込みファイルを扱えません。"; } }
		internal static string EndOfData { get { return "データの終わりに達しました。"; } }
		internal static string ErrorValue { get { return "値が正しくありません。"; } }
		internal static string ExcelOpen { get { return "Excel ファイルを開けません。"; } }
		internal static string FileHandle { get { return "ファイルの読み書きに失敗しました。"; } }
		internal static string FileType { get { return "ファイルの種類が正しくありません。"; } }
		/// <summary>
		/// Function's text reports that functions were called in the wrong order, not a bad
		/// argument. Param covers bad arguments.
		/// </summary>
		internal static string Function { get { return "関数の呼び出し順が正しくありません。"; } }
		/// <summary>
		/// InRepeatNext says a repeat is still in progress, while RepeatNext below says the repeat
		/// setting itself is wrong.
		/// </summary>
		internal static string InRepeatNext { get { return "繰り返しの途中です。"; } }
		internal static string Insert { get { return "挿入できませんでした。"; } }
		internal static string Internal { get { return "内部エラーが発生しました。"; } }
		/// <summary>
		/// InternalMemory reports a lack of memory, while Memory below reports a wrong memory
		/// position, which is a different condition.
		/// </summary>
		internal static string InternalMemory { get { return "メモリが足りません。"; } }
		internal static string InvalidFileName { get { return "ファイル名が正しくありません。"; } }
		internal static string Length { get { return "長さが正しくありません。"; } }
		internal static string Locate { get { return "位置の指定が正しくありません。"; } }
		internal static string MaxFileName { get { return "ファイル名が長すぎます。"; } }
		internal static string Memory { get { return "メモリ位置が正しくありません。"; } }
		/// <summary>
		/// Despite the name, the text only says that another process is already running.
		/// </summary>
		internal static string Mutex { get { return "別の処理が実行中です。"; } }
		internal static string NoData { get { return "データがありません。"; } }
		internal static string NotExcel { get { return "Excel ファイルではありません。"; } }
		internal static string NotOpen { get { return "ファイルが開かれていません。"; } }
		internal static string NotPrinter { get { return "プリンタが見つかりません。"; } }
		internal static string NotSheet { get { return "シートが見つかりません。"; } }
		internal static string NotVariable { get { return "変数名が見つかりません。"; } }
		internal static string NowPrint { get { return "印刷中です。"; } }
		internal static string Param { get { return "引数が正しくありません。"; } }
		internal static string Paste { get { return "貼り付ける範囲の大きさが正しくありません。"; } }
		/// <summary>
		/// PrintAbort says printing was interrupted and PrintStop says it was stopped. SaveAbort
		/// and SaveStop split the same way, with SaveStop saying the save was cancelled.
		/// </summary>
		internal static string PrintAbort { get { return "印刷が中断されました。"; } }
		internal static string PrintStop { get { return "印刷が停止されました。"; } }
		internal static string Protect { get { return "ファイルは保護されています。"; } }
		internal static string RepeatNext { get { return "繰り返しの指定が正しくありません。"; } }
		internal static string Reporting { get { return "帳票の作成中にエラーが発生しました。"; } }
		internal static string SaveAbort { get { return "保存が中断されました。"; } }
		internal static string SaveDelete { get { return "保存先のファイルを削除できません。"; } }
		internal static string SaveStop { get { return "保存が取り消されました。"; } }
		internal static string SaveStream { get { return "ストリームに保存できません。"; } }
		internal static string SheetNo { get { return "シート番号が正しくありません。"; } }
		/// <summary>
		/// Start reports that the starting step was never done, while StartEnd reports starts and
		/// ends that do not pair up.
		/// </summary>
		internal static string Start { get { return "開始処理が行われていません。"; } }
		internal static string StartEnd { get { return "開始と終了の対応が正しくありません。"; } }
		internal static string Stream { get { return "ストリームを扱えません。"; } }
		internal static string TempCreate { get { return "一時ファイルを作成できません。"; } }
		internal static string TempOpen { get { return "一時ファイルを開けません。"; } }
		internal static string VarPoint { get { return "変数の位置が正しくありません。"; } }
		internal static string Version { get { return "ファイルのバージョンに対応していません。"; } }
		internal static string Write { get { return "書き込みできませんでした。"; } }
	}
}
