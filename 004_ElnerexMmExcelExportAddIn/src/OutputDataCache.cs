/*
 * Turns a built topic tree into a grid of strings and writes that grid as a CSV file. The
 * constructor sizes the grid from the tree's row and column counts plus one column per chosen task
 * property. FillDataCache must run before WriteDataToCsvFile: it allocates the grid and fills it
 * by traversing the tree with FillDataTableCells, which puts each topic at its node's row and
 * column. Writing skips column 0 and, in the outlined layout, row 0, and deletes the partial file
 * if writing fails.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.IO;
using System.Diagnostics;

namespace Elnerex.MmExcelExportAddIn
{
    internal class OutputDataCache
    {
        #region Instance Members

        private readonly ITopicTree<TopicData> _topicTree;
        private readonly LayoutType _layoutType;
        private readonly int _rowCount;
        private readonly int _columnCount;
        private readonly bool _addHeader;
        private readonly bool _addTaskInfo;
        /// <summary>
        /// Indexed [row, column]; cells no node fills stay null and are written as empty fields.
        /// </summary>
        private String[,] _dataTable;

        /// <summary>
        /// This order fixes the order of the task columns in both the header and every data row.
        /// </summary>
        private List<TaskData.TaskProperty> _taskInfoColumns = new List<TaskData.TaskProperty>(new TaskData.TaskProperty[]
            {
                TaskData.TaskProperty.Priority,
                TaskData.TaskProperty.Progress,
                TaskData.TaskProperty.StartDate,
                TaskData.TaskProperty.DueDate,
                TaskData.TaskProperty.Duration,
                TaskData.TaskProperty.Effort,
                TaskData.TaskProperty.Milestone,
                TaskData.TaskProperty.Resources
            });

        #endregion        

        #region Construction

        /// <summary>
        /// This class provides access to a DataCache that will be used to write the file.
        /// Default constructor is not supported.
        /// </summary>
        private OutputDataCache()
        {       
        }
        
        /// <summary>
        /// Constructs the look-up table from an ITopicTree. 
        /// </summary>
        /// <param name="topicTree">Used to get properties of the tree.</param>
        public OutputDataCache(ITopicTree<TopicData> topicTree, ExportSettings exportSettings)
        {
            _topicTree      = topicTree;
            _rowCount       = topicTree.RowCount;
            _columnCount    = topicTree.ColumnCount;
            
            _layoutType     = exportSettings.LayoutType;
            
            _addHeader = exportSettings.AddHeader;
            _addTaskInfo = exportSettings.AddTaskInfo;

            // Example: a tree with ColumnCount 4 and Effort excluded gives 4 + 7 = 11 columns,
            // with task values in indices 4 to 10.
            if (_addTaskInfo)
            {
                if (!exportSettings.IncludeTaskEffort)
                {
                    _taskInfoColumns.Remove(TaskData.TaskProperty.Effort);
                }

                // +1 column per each task info property chosen
                _columnCount += _taskInfoColumns.Count;
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Returns false without allocating for the rejected layout mix; otherwise returns the
        /// traversal result, which is false only when the traversal catches a system exception.
        /// </summary>
        public bool FillDataCache()
        {
            // Not a valid scenario. A tree built for the outlined layout cannot be
            // written in another layout.
            if (_topicTree.UseOutlinedLayout && _layoutType != LayoutType.OutlinedLayout)
            {
                return false;
            }

            _dataTable = new String[_rowCount, _columnCount];
            return _topicTree.Traverse(FillDataTableCells);
        }

        /// <summary>
        /// Returns true on success; on any system exception returns false, and if the file was
        /// opened it is closed and deleted.
        /// </summary>
        public bool WriteDataToCsvFile(string filePath, int codePage, string fieldSeparator)
        {
            bool dataValid = true;

            // The root node (if we're using it) is always assumed to be topic 
            // number 0.
            const int initialColumnIndex = 1;
            // Outlined trees put the root on row 0 and its children from row 1, so row 0 is
            // skipped; in the other layouts the first child shares row 0 with the root, so row 0
            // is written.
            int initialRowIndex = (_layoutType == LayoutType.OutlinedLayout) ? 1 : 0;

            StreamWriter  outputFile   = null;

            try
            {
                // An unknown code page throws here, before the file is opened, so no file is
                // created or deleted.
                Encoding e  = Encoding.GetEncoding(codePage);

                outputFile  = new StreamWriter(filePath, false, e);

                if (_addHeader)
                {
                    // The level count excludes column 0: ColumnCount 4 gives three level headers,
                    // matching data columns 1 to 3.
                    WriteHeaderRecord(outputFile, _topicTree.ColumnCount - initialColumnIndex, fieldSeparator);
                }

                for (int row = initialRowIndex; row < _rowCount; row++)
                {
                    for (int col = initialColumnIndex; col < _columnCount; col++)
                    {
                        String itemStr = _dataTable[row, col];

                        // Grid text already has its quotes doubled, so only the surrounding quotes
                        // are added here.
                        if (itemStr != null)
                        {
                            outputFile.Write("\"" + itemStr + "\"");
                        }

                        // A separator follows every cell, the last included, so each data row ends
                        // with a trailing separator, unlike the header row.
                        outputFile.Write(fieldSeparator);
                    }

                    outputFile.Write("\r\n");
                }
            }
            catch (SystemException)
            {
                dataValid = false;
            }
            finally
            {
                if (outputFile != null)
                {
                    outputFile.Close();

                    // if an error occurred, delete the file
                    if (!dataValid)
                    {
                        // Runs only when the writer was created, so a failure before the file
                        // opened leaves an existing file untouched.
                        File.Delete(filePath);
                    }
                }
            }

            return dataValid;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Places one node's text, and possibly its task properties, into the grid. Nodes without
        /// topic data are skipped and still report success; any system exception, such as a null
        /// Text reaching ConvertString, yields false.
        /// </summary>
        private bool FillDataTableCells(ITopicTreeNode<TopicData> node)
        {
            int row         = node.Row;
            int column      = node.Column;
            TopicData td    = node.TopicData;

            if (td == null)
            {
                return true;
            }

            try
            {
                // Topic data first
                String valueStr = ConvertString(td.Text);
                _dataTable[row, column] = valueStr;

                // The pivot layout repeats a parent's text down every row its subtree spans: a
                // topic at row 2 with RowCount 3 fills rows 2, 3 and 4 of its column.
                if (_layoutType == LayoutType.PivotLayout)
                {
                    for (int i = 1; i < node.RowCount; i++)
                    {
                        _dataTable[row + i, column] = valueStr;
                    }
                }

                // Now task info data...
                if (_addTaskInfo)
                {
                    // In the outlined layout every node has its own row, so every node gets task
                    // data; elsewhere only leaves, marked by RowCount 0, do, since a parent shares
                    // its first row with a descendant.
                    if (_layoutType == LayoutType.OutlinedLayout || node.RowCount == 0)
                    {
                        Debug.Assert(_layoutType != LayoutType.PivotLayout || node.RowCount == 0);
                        if (_addTaskInfo && td.TaskData != null)
                        {
                            TaskData taskData   = td.TaskData;
                            // Task columns start right after the level columns, counted by the
                            // tree's ColumnCount rather than the widened _columnCount.
                            int colIndex        = _topicTree.ColumnCount;

                            for (int i = 0; i < _taskInfoColumns.Count; i++)
                            {
                                valueStr                = taskData.GetTaskPropertyString(_taskInfoColumns[i]);

                                // Only the Resources value is quote-escaped; the other property
                                // strings are stored as returned.
                                if (_taskInfoColumns[i] == TaskData.TaskProperty.Resources)
                                {
                                    valueStr                = ConvertString(valueStr);
                                }

                                _dataTable[row, colIndex]   = valueStr;

                                colIndex++;
                            }
                        }
                    } 
                }
            }
            catch (SystemException)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Writes the header record. Can write N number of levels. Will add task information columns 
        /// if needed.
        /// </summary>
        /// <param name="outputFile"></param>
        /// <param name="levelCount"></param>
        /// <param name="fieldSeparator"></param>
        private void WriteHeaderRecord(StreamWriter outputFile, int levelCount, String fieldSeparator)
        {
            if (!_addHeader)
            {
                return;
            }

            string levelHeaderLabel = MmExcelExportAddIn.NodeLevelColumnHeaderFormat;
            for (int i = 0; i < levelCount; i++)
            {
                // Levels are numbered from 1, and each label is followed by a separator even when
                // no task columns follow.
                outputFile.Write(String.Format(levelHeaderLabel, i + 1) + fieldSeparator);
            }

            if (_addTaskInfo)
            {
                string headerLabel = string.Empty;

                // Labels follow _taskInfoColumns, so they line up with the task values placed by
                // FillDataTableCells.
                for (int i = 0, j = _taskInfoColumns.Count; i < j; i++)
                {
                    switch (_taskInfoColumns[i])
                    {
                        case TaskData.TaskProperty.Priority:
                            headerLabel = MmExcelExportAddIn.PriorityColumnHeader;
                            break;
                        case TaskData.TaskProperty.Progress:
                            headerLabel = MmExcelExportAddIn.ProgressColumnHeader;
                            break;
                        case TaskData.TaskProperty.StartDate:
                            headerLabel = MmExcelExportAddIn.StartColumnHeader;
                            break;
                        case TaskData.TaskProperty.DueDate:
                            headerLabel = MmExcelExportAddIn.DueColumnHeader;
                            break;
                        case TaskData.TaskProperty.Duration:
                            headerLabel = MmExcelExportAddIn.DurationColumnHeader;
                            break;
                        case TaskData.TaskProperty.Resources:
                            headerLabel = MmExcelExportAddIn.ResourcesColumnHeader;
                            break;
                        case TaskData.TaskProperty.Milestone:
                            headerLabel = MmExcelExportAddIn.MilestoneColumnHeader;
                            break;
                        case TaskData.TaskProperty.Effort:
                            headerLabel = MmExcelExportAddIn.EffortColumnHeader;
                            break;
                    }

                    // append a separator but not if it's the last one
                    if (i < j - 1)
                    {
                        outputFile.Write(headerLabel + fieldSeparator);
                    }
                    else
                    {
                        // only write the label itself to avoid a trailing separator
                        outputFile.Write(headerLabel);
                    }
                }
            }

            outputFile.Write("\r\n");
        }

        /// <summary>
        /// Doubles every double quote, the CSV escape inside a quoted field: say "hi" becomes say
        /// ""hi"". A null string throws.
        /// </summary>
        private string ConvertString(string sourceString)
        {
            // double any "s in the text string
            return sourceString.Replace("\"", "\"\"");
        }

        #endregion
    }
}
