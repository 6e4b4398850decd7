/*
 * Keeps variable-name definitions in searchTable, sorted by ChildCompare. That order is name
 * ignoring case, then txtBoxId, then sy, then sx. Lookups go through the base class's BinarySearch
 * over that list. SearchVarNameNo finds or inserts one definition. GetVarIndexPosition returns the
 * run of entries that share a name. ChangeAddress moves or removes entries through
 * FormulaCtrl.ChangeAddressXYW. CopyTo appends independent copies into another instance.
 */
namespace JalvoRia.Xlsx
{
    using System;
    using System.Collections.Generic;

    class XlsxVarName : SortArray<XlsxVarNameDef>
    {
        internal List<XlsxVarNameDef> searchTable = new List<XlsxVarNameDef>();

        public XlsxVarName()
        {
        }

        /// <summary>
        /// Appends to s.searchTable without clearing or re-sorting it. The source is already in
        /// sorted order, so an empty target ends up sorted. Each copy gets its own CT_txBody filled
        /// by Copy rather than sharing the source's body object.
        /// </summary>
        internal void CopyTo(ref XlsxVarName s)
        {
            for (int count = searchTable.Count, i = 0; i < count; i++)
            {
                XlsxVarNameDef def = new XlsxVarNameDef();
                XlsxVarNameDef source = searchTable[i];

                def.name = source.name;
                def.sx = source.sx;
                def.sy = source.sy;

                def.xf = source.xf;
                def.txtBoxId = source.txtBoxId;
                if (source.txBody != null)
                {
                    if (def.txBody == null)
                    {
                        def.txBody = new CT_txBody();
                    }
                    def.txBody.Copy(source.txBody);
                }

                s.searchTable.Add(def);
            }
        }

        /// <summary>
        /// Managed cleanup runs only when disposing is true and the object is not yet disposed.
        /// After it, searchTable is null, so later calls on this instance fail.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (disposing)
                {
                    searchTable.Clear();
                    searchTable = null;
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Returns the index of an entry that ChildCompare rates equal, or -1 when there is none
        /// and isCreate is false. Otherwise SortedAddChild inserts varNameDef so the list stays
        /// sorted, and its result is returned.
        /// </summary>
        internal int SearchVarNameNo(XlsxVarNameDef varNameDef, bool isCreate)
        {
            int matchPos = BinarySearch(varNameDef, SearchMode.FindOnly, searchTable);
            if (matchPos >= 0)
            {
                return matchPos;
            }
            if (!isCreate)
            {
                return -1;
            }
            return SortedAddChild(varNameDef, searchTable);
        }

        /// <summary>
        /// Sorting puts equal names next to each other. The loop therefore counts forward from the
        /// position BinarySearch gives in FindOfStartPos mode, for as long as names match s
        /// ignoring case. For example, with names A, B, b, C, s "b" and a start of 1, it sets
        /// startPos to 1 and varCount to 2. The ref values are left untouched when s is null or no
        /// match is found.
        /// </summary>
        internal bool GetVarIndexPosition(string s, ref int startPos, ref int varCount)
        {
            if (s == null)
            {
                return false;
            }

            XlsxVarNameDef refDef = new XlsxVarNameDef();
            refDef.name = s;

            int matchPos = BinarySearch(refDef, SearchMode.FindOfStartPos, searchTable);
            if (matchPos < 0)
            {
                return false;
            }

            varCount = 0;
            startPos = matchPos;
            for (int count = searchTable.Count, i = matchPos; i < count; i++)
            {
                if (String.Compare(s, searchTable[i].name, StringComparison.OrdinalIgnoreCase) != 0)
                {
                    break;
                }
                varCount++;
            }
            if (varCount <= 0)
            {
                return false;
            }
            return true;
        }

        internal XlsxVarNameDef GetVarNameDef(int index)
        {
            if (index < 0 || index >= searchTable.Count)
            {
                return null;
            }
            return searchTable[index];
        }

        /// <summary>
        /// Defines the sort order used by every search and insert here: name ignoring case, then
        /// txtBoxId, then row sy, then column sx.
        /// </summary>
        internal override int ChildCompare(XlsxVarNameDef item1, XlsxVarNameDef item2)
        {
            int compareValue;

            compareValue = String.Compare(item1.name, item2.name, StringComparison.OrdinalIgnoreCase);
            if (compareValue != 0)
            {
                return compareValue;
            }
            compareValue = item1.txtBoxId - item2.txtBoxId;
            if (compareValue != 0)
            {
                return compareValue;
            }
            // For text-box entries (txtBoxId not 0) whose txBody objects differ, this returns -1
            // without going on to coordinates. Two such entries therefore never compare as equal,
            // and a search never matches them to each other.
            if (item1.txtBoxId != 0 && item1.txBody != item2.txBody)
            {
                return -1;
            }
            compareValue = item1.sy - item2.sy;
            if (compareValue != 0)
            {
                return compareValue;
            }
            return item1.sx - item2.sx;
        }

        /// <summary>
        /// Each entry's sx and sy are passed by ref, so ChangeAddressXYW updates them in place.
        /// Local copies are passed as the second coordinate pair. Any nonzero result counts as a
        /// change. An unmatch result removes the entry, and i and count are stepped back so the
        /// next entry is not skipped. The return value is true if at least one entry changed.
        /// </summary>
        internal bool ChangeAddress(int baseX, int baseY, int deleteXCount, int deleteYCount, int moveXCount, int moveYCount)
        {
            int count = searchTable.Count;
            bool isChange = false;
            int ret;
            for (int i = 0; i < count; i++)
            {
                XlsxVarNameDef varNameDef = searchTable[i];
                if (varNameDef != null)
                {
                    int sx = varNameDef.sx;
                    int sy = varNameDef.sy;

                    ret = FormulaCtrl.ChangeAddressXYW(baseX, baseY,
                        deleteXCount, deleteYCount, moveXCount, moveYCount,
                        ref varNameDef.sx, ref varNameDef.sy, 3,
                        ref sx, ref sy, 3, false);
                    if (ret != 0)
                    {
                        isChange = true;
                    }
                    if (ret == (int)ExchangeChangeAddress.unmatch)
                    {
                        searchTable.RemoveAt(i);
                        i--;
                        count--;
                    }
                }
            }
            return isChange;
        }
    }
}
