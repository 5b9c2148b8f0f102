namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// The layout used for the exported table.
    /// </summary>
    internal enum LayoutType : int
    {
        OutlinedLayout  = 1,
        TableLayout     = 2,
        PivotLayout     = 3,
    }
}
