namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// The choices that shape the exported table. The defaults are those of a plain export.
    /// </summary>
    internal class ExportSettings
    {
        public LayoutType LayoutType    { get; set; } = LayoutType.OutlinedLayout;
        public bool AddHeader           { get; set; } = true;
        public bool AddTaskInfo         { get; set; } = true;
        public bool IncludeTaskEffort   { get; set; } = true;
    }
}
