namespace JalvoRia.VBReport
{
    using System;
    using System.IO;

    /// <summary>
    /// A work file of the library in a given folder (the system temp folder when none is given).
    /// Create makes it (kept open or not), GetFileName names it, Dispose deletes it.
    /// </summary>
    internal sealed class TemporaryFile : IDisposable
    {
        private readonly string directory;
        private string fileName;
        private FileStream stream;

        internal TemporaryFile(string directory)
        {
            this.directory = directory;
        }

        internal bool Create(bool keepOpen)
        {
            Close();
            if (fileName == null)
            {
                string dir = string.IsNullOrEmpty(directory) ? Path.GetTempPath() : directory;
                fileName = Path.Combine(dir, "jr" + Guid.NewGuid().ToString("N") + ".tmp");
            }
            try
            {
                stream = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite);
            }
            catch (Exception)
            {
                fileName = null;
                return false;
            }
            if (!keepOpen)
                Close();
            return true;
        }

        internal string GetFileName()
        {
            return fileName;
        }

        internal void Close()
        {
            if (stream != null)
            {
                stream.Dispose();
                stream = null;
            }
        }

        public void Dispose()
        {
            Close();
            if (fileName != null)
            {
                try
                {
                    if (File.Exists(fileName))
                        File.Delete(fileName);
                }
                catch (Exception)
                {
                }
                fileName = null;
            }
        }
    }
}

namespace JalvoRia.Xlsx
{
    using System;
    using System.Collections.Generic;

    /// <summary>Base of the xlsx engine's objects that hold work files or large buffers (the Xls engine's base under the xlsx name).</summary>
    abstract class XlsxDisposable : JalvoRia.Xls.XlsDisposable
    {
    }

    enum SearchMode
    {
        /// <summary>Any matching item.</summary>
        FindOnly,
        /// <summary>The first of the matching items.</summary>
        FindOfStartPos,
    }

    /// <summary>A list kept sorted by ChildCompare, searched by halves.</summary>
    abstract class SortArray<T> : XlsxDisposable
    {
        internal abstract int ChildCompare(T item1, T item2);

        /// <summary>
        /// FindOnly: index of an item equal to item, or -1. FindOfStartPos: the first index whose item
        /// is not below item (where a run of equal leading keys starts), or -1 past the end.
        /// </summary>
        internal int BinarySearch(T item, SearchMode mode, List<T> list)
        {
            int lo = 0, hi = list.Count;
            while (lo < hi)
            {
                int mid = (lo + hi) / 2;
                if (ChildCompare(list[mid], item) < 0)
                    lo = mid + 1;
                else
                    hi = mid;
            }
            if (lo >= list.Count)
                return -1;
            if (mode == SearchMode.FindOfStartPos)
                return lo;
            return ChildCompare(list[lo], item) == 0 ? lo : -1;
        }

        /// <summary>Inserts item at its sorted place and returns that index.</summary>
        internal int SortedAddChild(T item, List<T> list)
        {
            int lo = 0, hi = list.Count;
            while (lo < hi)
            {
                int mid = (lo + hi) / 2;
                if (ChildCompare(list[mid], item) <= 0)
                    lo = mid + 1;
                else
                    hi = mid;
            }
            list.Insert(lo, item);
            return lo;
        }
    }

    enum ExchangeChangeAddress
    {
        match = 0,
        changed = 1,
        unmatch = -1,
    }

    /// <summary>Moves cell addresses when rows or columns are inserted or deleted.</summary>
    static class FormulaCtrl
    {
        /// <summary>
        /// Moves the range (x1,y1)-(x2,y2) for deleteX columns / deleteY rows deleted at (baseX, baseY)
        /// and moveX columns / moveY rows inserted there. Returns match (0) when nothing moved,
        /// changed (1) when it moved or shrank, unmatch (-1) when the whole range was deleted.
        /// The flags (absolute/relative parts) do not change how a cell moves.
        /// </summary>
        internal static int ChangeAddressXYW(int baseX, int baseY, int deleteX, int deleteY, int moveX, int moveY,
            ref int x1, ref int y1, int flag1, ref int x2, ref int y2, int flag2, bool whole)
        {
            bool changed = false;
            if (!Shift(baseY, deleteY, moveY, ref y1, ref y2, ref changed))
                return (int)ExchangeChangeAddress.unmatch;
            if (!Shift(baseX, deleteX, moveX, ref x1, ref x2, ref changed))
                return (int)ExchangeChangeAddress.unmatch;
            return changed ? (int)ExchangeChangeAddress.changed : (int)ExchangeChangeAddress.match;
        }

        private static bool Shift(int b, int delete, int move, ref int p1, ref int p2, ref bool changed)
        {
            if (delete > 0)
            {
                int lo = Math.Min(p1, p2), hi = Math.Max(p1, p2);
                int end = b + delete;
                if (lo >= b && hi < end)
                    return false;
                int nlo = lo >= end ? lo - delete : (lo >= b ? b : lo);
                int nhi = hi >= end ? hi - delete : (hi >= b ? b - 1 : hi);
                if (nlo != lo || nhi != hi)
                {
                    changed = true;
                    if (p1 <= p2) { p1 = nlo; p2 = nhi; } else { p1 = nhi; p2 = nlo; }
                }
            }
            if (move != 0)
            {
                if (p1 >= b) { p1 += move; changed = true; }
                if (p2 >= b) { p2 += move; changed = true; }
            }
            return true;
        }
    }
}
