using System;
using System.Collections.Generic;

namespace JalvoRia.Xls
{
	/// <summary>A variable-name cell: its text ("**Name"), place and cell attribute.</summary>
	internal class VarName
	{
		public string str;
		public int sx;
		public int sy;
		public int ixfe;
	}

	/// <summary>The variable-name cells of a sheet, sorted by name (case-insensitive), then row, then column.</summary>
	internal class XlsVarName
	{
		public List<VarName> varNameList = new List<VarName>();

		public void Add(string str, int sx, int sy, int ixfe)
		{
			varNameList.Add(new VarName { str = str, sx = sx, sy = sy, ixfe = ixfe });
		}

		public void Sort()
		{
			varNameList.Sort((a, b) =>
			{
				int c = string.Compare(a.str, b.str, StringComparison.OrdinalIgnoreCase);
				if (c != 0) return c;
				if (a.sy != b.sy) return a.sy - b.sy;
				return a.sx - b.sx;
			});
		}

		/// <summary>
		/// Finds the first entry of varName and sets index to it. False when there is none.
		/// </summary>
		public bool start(string varName, ref int index)
		{
			for (int i = 0; i < varNameList.Count; i++)
			{
				if (string.Compare(varNameList[i].str, varName, StringComparison.OrdinalIgnoreCase) == 0)
				{
					index = i;
					return true;
				}
			}
			return false;
		}
	}
}
