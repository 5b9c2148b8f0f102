namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// A strongly-typed resource class for the strings in MmExcelExportAddIn.resx.
    /// </summary>
    internal class MmExcelExportAddIn
    {
        private static System.Resources.ResourceManager resourceMan;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new System.Resources.ResourceManager("Elnerex.MmExcelExportAddIn.MmExcelExportAddIn",
                        typeof(MmExcelExportAddIn).Assembly);
                }
                return resourceMan;
            }
        }

        internal static System.Globalization.CultureInfo Culture { get; set; }

        internal static string CommandCaption
        {
            get { return ResourceManager.GetString("CommandCaption", Culture); }
        }

        internal static string CommandToolTip
        {
            get { return ResourceManager.GetString("CommandToolTip", Culture); }
        }

        internal static string FileDialogFilter
        {
            get { return ResourceManager.GetString("FileDialogFilter", Culture); }
        }

        internal static string NodeLevelColumnHeaderFormat
        {
            get { return ResourceManager.GetString("NodeLevelColumnHeaderFormat", Culture); }
        }

        internal static string PriorityColumnHeader
        {
            get { return ResourceManager.GetString("PriorityColumnHeader", Culture); }
        }

        internal static string ProgressColumnHeader
        {
            get { return ResourceManager.GetString("ProgressColumnHeader", Culture); }
        }

        internal static string StartColumnHeader
        {
            get { return ResourceManager.GetString("StartColumnHeader", Culture); }
        }

        internal static string DueColumnHeader
        {
            get { return ResourceManager.GetString("DueColumnHeader", Culture); }
        }

        internal static string DurationColumnHeader
        {
            get { return ResourceManager.GetString("DurationColumnHeader", Culture); }
        }

        internal static string EffortColumnHeader
        {
            get { return ResourceManager.GetString("EffortColumnHeader", Culture); }
        }

        internal static string MilestoneColumnHeader
        {
            get { return ResourceManager.GetString("MilestoneColumnHeader", Culture); }
        }

        internal static string ResourcesColumnHeader
        {
            get { return ResourceManager.GetString("ResourcesColumnHeader", Culture); }
        }

        internal static string MilestoneValue
        {
            get { return ResourceManager.GetString("MilestoneValue", Culture); }
        }

        internal static string HoursFormat
        {
            get { return ResourceManager.GetString("HoursFormat", Culture); }
        }

        internal static string DaysFormat
        {
            get { return ResourceManager.GetString("DaysFormat", Culture); }
        }

        internal static string WeeksFormat
        {
            get { return ResourceManager.GetString("WeeksFormat", Culture); }
        }

        internal static string MonthsFormat
        {
            get { return ResourceManager.GetString("MonthsFormat", Culture); }
        }
    }
}
