/*
 * Plain record of one variable-name entry, searched and sorted by XlsxVarName.
 */
namespace JalvoRia.Xlsx
{
    class XlsxVarNameDef
    {
        internal string name;
        internal int sx, sy;

        internal int xf;
        internal int txtBoxId;
        internal CT_txBody txBody;
    }
}
