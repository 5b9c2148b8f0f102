/*
 * Drives the CSV export add-in against an Application from the interop library. Each test gets a
 * new application, a connected ExcelExportAddIn and a temporary directory, and Dispose disconnects
 * the add-in and deletes the directory. Exports run three ways: through the add-in's command,
 * whose save dialog is answered from a timer; through the csv export filter; or directly through
 * Execute, via a small subclass. Expected CSV texts are built from header, task and row constants
 * and compared whole. They cover the outlined, table and pivot layouts, headers, task and effort
 * columns, a map with only a central topic, and behaviour after disconnection.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Elnerex.MindManager.Interop;
using Elnerex.MmExcelExportAddIn;
using Extensibility;
using Xunit;
using Application = Elnerex.MindManager.Interop.Application;
using Control = System.Windows.Forms.Control;

// TopicTree keeps its delegates and layout in static members, and the culture is per thread.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ElnerexMmExcelExportAddIn.Tests
{
    public class ExcelExportTests : IDisposable
    {
        /// <summary>
        /// One directory per instance, since xUnit creates a new class instance for every test.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "elnerex-csv-" + Guid.NewGuid().ToString("N"));
        readonly Application app = new Application(MmEdition.mm_Professional);
        readonly ExcelExportAddIn addIn = new ExcelExportAddIn();

        public ExcelExportTests()
        {
            // The expected rows depend on this format, for example 1 March 2024 written as
            // "03/01/2024".
            CultureInfo.CurrentCulture = CultureInfo.InvariantCulture;
            Directory.CreateDirectory(dir);
            Array custom = new object[0];
            // Connecting as at startup registers the add-in's command and its csv export filter
            // with app, where the tests look them up.
            addIn.OnConnection(app, ext_ConnectMode.ext_cm_Startup, addIn, ref custom);
        }

        public void Dispose()
        {
            Array custom = new object[0];
            addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom);
            Directory.Delete(dir, true);
        }

        // Central -> {A -> {A1, A2}, B, 'C "q", d' -> {C1 -> {C1a}}}; A and A1 have tasks.
        Document SmallMap()
        {
            // Only A1 has full task data. A has just a priority, which the outlined export shows
            // as "1" with the other task cells empty.
            Document map = app.NewDocument("Plan");
            Topic a = map.CentralTopic.AddSubTopic("A");
            a.Task.Priority = MmTaskPriority.mmTaskPriority1;
            Topic a1 = a.AddSubTopic("A1");
            a1.Task.Priority = MmTaskPriority.mmTaskPriority2;
            a1.Task.Complete = 50;
            a1.Task.StartDate = new DateTime(2024, 3, 1);
            a1.Task.DueDate = new DateTime(2024, 3, 4);
            a1.Task.DurationInHours = 16;
            a1.Task.EffortInHours = 4;
            a1.Task.Milestone = true;
            // Contains a comma and quotes, so the CSV must quote the field and double the inner
            // quotes, as A1Task shows.
            a1.Task.Resources = "Ann, \"Bo\"";
            a.AddSubTopic("A2");
            map.CentralTopic.AddSubTopic("B");
            // This text also has a comma and quotes. C1a gives the tree its third level, which
            // sets the number of Level columns to three.
            map.CentralTopic.AddSubTopic("C \"q\", d").AddSubTopic("C1").AddSubTopic("C1a");
            return map;
        }

        /// <summary>
        /// Calls Execute with LockableOptions.None and false for its fifth argument, passing the
        /// rest through.
        /// </summary>
        class Exporter : InteractiveCommandBase
        {
            public bool Export(Document document, ExportSettings settings, string path, bool enableTaskInfo) =>
                Execute(document, settings, LockableOptions.None, path, false, enableTaskInfo);
        }

        /// <summary>
        /// Writes to a file named after the layout, so a later export with the same layout
        /// overwrites it. The export must report success. effort and enable default to true, so
        /// their columns appear unless a test turns them off.
        /// </summary>
        string Export(Document map, LayoutType layout, bool header, bool taskInfo, bool effort = true, bool enable = true)
        {
            string path = Path.Combine(dir, layout + ".csv");
            var settings = new ExportSettings { LayoutType = layout, AddHeader = header, AddTaskInfo = taskInfo, IncludeTaskEffort = effort };
            Assert.True(new Exporter().Export(map, settings, path, enable));
            return File.ReadAllText(path);
        }

        /// <summary>
        /// Puts CRLF after every line, the last included, so Lines("a", "") gives "a\r\n\r\n".
        /// </summary>
        static string Lines(params string[] lines) => string.Concat(lines.Select(line => line + "\r\n"));

        /// <summary>
        /// One Level column per depth below the central topic, each followed by a comma so the task
        /// header continues the same line.
        /// </summary>
        const string Header = "Level 1,Level 2,Level 3,";
        const string TaskHeader = "Priority,Progress,Start,Due,Duration,Effort,Milestone,Resources";
        /// <summary>
        /// A1's task cells: priority 2, 50% complete, the two dates, 16 duration hours shown as "2
        /// days", 4 effort hours, milestone "Yes" and the resources with inner quotes doubled. The
        /// row ends in a comma.
        /// </summary>
        const string A1Task = "\"2\",\"50%\",\"03/01/2024\",\"03/04/2024\",\"2 days\",\"4 hours\",\"Yes\",\"Ann, \"\"Bo\"\"\",";

        /// <summary>
        /// Outlined export with header and task columns. Each topic is on its own row, in the
        /// column of its depth. A and A1 fill task cells (A with "1" and empty strings), while rows
        /// of topics without tasks have bare commas.
        /// </summary>
        static readonly string OutlinedWithAll = Lines(Header + TaskHeader,
            "\"A\",,,\"1\",\"\",\"\",\"\",\"\",\"\",\"\",\"\",", ",\"A1\",," + A1Task, ",\"A2\",,,,,,,,,,",
            "\"B\",,,,,,,,,,,", "\"C \"\"q\"\", d\",,,,,,,,,,,", ",\"C1\",,,,,,,,,,", ",,\"C1a\",,,,,,,,,");

        /// <summary>
        /// Depth first, each parent listed before its children.
        /// </summary>
        static IEnumerable<Control> AllControls(Control parent) =>
            parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(AllControls(c)));

        /// <summary>Answers the next save-file dialog from a timer: types the name and saves, or cancels (null).</summary>
        static Func<string> AnswerSaveDialog(string fileName)
        {
            // Set by the tick handler. The returned delegate is read after the command's click has
            // run the dialog.
            string offered = null;
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                // The timer keeps ticking until a modal form is open, and the first modal form
                // found is taken as the save dialog.
                Form dialog = System.Windows.Forms.Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal);
                if (dialog == null) return;
                // Disposing stops the timer, so each call answers one dialog at most.
                timer.Dispose();
                // The editable combo box holds the file name. Its text before being overwritten is
                // the name the dialog offered, such as "Plan.csv" for a map named Plan.
                ComboBox name = AllControls(dialog).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown);
                offered = name.Text;
                name.Text = fileName ?? "";
                // A null fileName clears the name and clicks Cancel; otherwise the path is typed
                // and Save is clicked.
                AllControls(dialog).OfType<Button>().First(b => b.Text == (fileName == null ? "Cancel" : "Save")).PerformClick();
            };
            timer.Start();
            return () => offered;
        }

        [Fact]
        public void CommandIsListedAndEnabledWithAMapOpen()
        {
            Command command = app.Commands.Cast<Command>().Single();
            Assert.Equal("Elnerex.MmExcelExportAddIn", command.ProgId);
            Assert.Equal("ExportToExcelCommand", command.Name);
            Assert.EndsWith(Path.Combine("sys", "DocCSV_16x16.png"), command.ImagePath);
            Assert.EndsWith(Path.Combine("sys", "DocCSV_32x32.png"), command.LargeImagePath);

            // With no document open the command is disabled. Opening one enables it, and it is not
            // shown checked.
            command.QueryState(out bool enabled, out bool _);
            Assert.False(enabled);
            app.NewDocument("Plan");
            command.QueryState(out enabled, out bool isChecked);
            Assert.True(enabled);
            Assert.False(isChecked);
        }

        [Fact]
        public void ClickAsksForAFileNameAndWritesTheMap()
        {
            SmallMap();
            Command command = app.Commands.Cast<Command>().Single();
            string path = Path.Combine(dir, "map.csv");

            // A cancelled dialog still counts as a handled click, but no file is written.
            AnswerSaveDialog(null);
            Assert.True(command.PerformClick());
            Assert.False(File.Exists(path));

            Func<string> offered = AnswerSaveDialog(path);
            Assert.True(command.PerformClick());
            // The dialog offered the map's name with the csv extension, and the file holds the
            // same outlined export with header and task columns that the filter writes.
            Assert.Equal("Plan.csv", offered());
            Assert.Equal(OutlinedWithAll, File.ReadAllText(path));
        }

        [Fact]
        public void ExportFilterWritesTheMapWithoutADialog()
        {
            Document map = SmallMap();
            ExportFilter filter = app.ExportFilters.Cast<ExportFilter>().Single(f => f.Extension == "csv");
            string path = Path.Combine(dir, "filter.csv");

            Assert.True(filter.Run(map, path));
            Assert.Equal(OutlinedWithAll, File.ReadAllText(path));

            // A target directory that doesn't exist is reported by a false return, not an
            // exception.
            Assert.False(filter.Run(map, Path.Combine(dir, "missing", "filter.csv")));
        }

        [Fact]
        public void DisconnectionDetachesTheCommandAndTheFilter()
        {
            Document map = SmallMap();
            string path = Path.Combine(dir, "after.csv");
            Array custom = new object[0];
            // After the user closes the add-in, the filter still listed by app must report failure
            // and write nothing.
            addIn.OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, ref custom);

            Assert.False(app.ExportFilters.Cast<ExportFilter>().Single().Run(map, path));
            Assert.False(File.Exists(path));
        }

        /// <summary>
        /// The layout goes in as an int, and rows are split on '|'. Outlined puts each topic on its
        /// own row at its depth. Table puts a chain on one row and leaves a repeated parent blank.
        /// Pivot repeats the parent, as "A" before A2.
        /// </summary>
        [Theory]
        [InlineData((int)LayoutType.OutlinedLayout, "\"A\",,,|,\"A1\",,|,\"A2\",,|\"B\",,,|\"C \"\"q\"\", d\",,,|,\"C1\",,|,,\"C1a\",")]
        [InlineData((int)LayoutType.TableLayout, "\"A\",\"A1\",,|,\"A2\",,|\"B\",,,|\"C \"\"q\"\", d\",\"C1\",\"C1a\",")]
        [InlineData((int)LayoutType.PivotLayout, "\"A\",\"A1\",,|\"A\",\"A2\",,|\"B\",,,|\"C \"\"q\"\", d\",\"C1\",\"C1a\",")]
        public void EachLayoutWithoutHeaderAndTaskColumns(int layout, string rows)
        {
            Assert.Equal(Lines(rows.Split('|')), Export(SmallMap(), (LayoutType)layout, false, false));
        }

        [Fact]
        public void TaskColumnsFillEveryOutlinedRowButOnlyTheLeavesOfATable()
        {
            Document map = SmallMap();
            Assert.Equal(OutlinedWithAll, Export(map, LayoutType.OutlinedLayout, true, true));

            string table = Lines(Header + TaskHeader, "\"A\",\"A1\",," + A1Task, "{0},\"A2\",,,,,,,,,,",
                "\"B\",,,,,,,,,,,", "\"C \"\"q\"\", d\",\"C1\",\"C1a\",,,,,,,,,");
            // In table and pivot only the last row of each chain carries task cells, so A's
            // priority is not shown and A1's task sits on A's row. The {0} slot is the A2 row's
            // parent cell: blank for table, "A" for pivot.
            Assert.Equal(string.Format(table, ""), Export(map, LayoutType.TableLayout, true, true));
            Assert.Equal(string.Format(table, "\"A\""), Export(map, LayoutType.PivotLayout, true, true));
        }

        [Fact]
        public void EffortAndTaskColumnsCanBeLeftOut()
        {
            Document map = SmallMap();
            string withoutEffort = Export(map, LayoutType.TableLayout, true, true, effort: false);
            // Without effort, the Effort header is gone and Duration is followed directly by
            // Milestone in the rows.
            Assert.StartsWith(Header + "Priority,Progress,Start,Due,Duration,Milestone,Resources\r\n", withoutEffort);
            Assert.Contains("\"2 days\",\"Yes\"", withoutEffort);

            // Requesting task info with enableTaskInfo false must give the same file as not
            // requesting it.
            Assert.Equal(Export(map, LayoutType.TableLayout, true, false), Export(map, LayoutType.TableLayout, true, true, enable: false));
        }

        [Fact]
        public void AMapWithOnlyTheCentralTopicHasNoTopicRows()
        {
            Document map = app.NewDocument("Only");
            // With no topics below the central one there are no Level columns. The outlined header
            // is just the task header, and the table adds one row of empty cells. Without a
            // header, outlined writes nothing, while pivot still writes one empty line.
            Assert.Equal(Lines(TaskHeader), Export(map, LayoutType.OutlinedLayout, true, true));
            Assert.Equal(Lines(TaskHeader, ",,,,,,,,"), Export(map, LayoutType.TableLayout, true, true));
            Assert.Equal("", Export(map, LayoutType.OutlinedLayout, false, false));
            Assert.Equal(Lines(""), Export(map, LayoutType.PivotLayout, false, false));
        }
    }
}
