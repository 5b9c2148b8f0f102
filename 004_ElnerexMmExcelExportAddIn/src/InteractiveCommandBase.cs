using System;
using System.Collections.Generic;
using System.Globalization;
using Elnerex.MindManager.Interop;

namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// The base of the add-in's commands: it holds the application and writes a document's topics
    /// as a CSV table.
    /// </summary>
    internal abstract class InteractiveCommandBase
    {
        protected Application _application;
        protected bool _enableTaskInfoExport    = true;

        /// <summary>
        /// A command can run while a document is active.
        /// </summary>
        protected bool IsCommandEnabled()
        {
            return _application != null && _application.ActiveDocument != null;
        }

        /// <summary>
        /// Writes the topics below the document's central topic to filePath as a CSV table, with the
        /// current culture's code page and list separator.
        /// </summary>
        /// <param name="exportSettings">The table's layout and columns; null for the defaults.</param>
        /// <param name="lockedOptions">The options a caller fixes; nothing here lets a user change them.</param>
        /// <param name="interactive">True to show an error to the user.</param>
        /// <param name="enableTaskInfoExport">False leaves the task columns out whatever the settings say.</param>
        /// <returns>True if the file was written.</returns>
        protected bool Execute(Document document, ExportSettings exportSettings, LockableOptions lockedOptions,
            string filePath, bool interactive, bool enableTaskInfoExport)
        {
            ExportSettings settings = exportSettings ?? new ExportSettings();

            settings.AddTaskInfo    = settings.AddTaskInfo && enableTaskInfoExport;

            try
            {
                TopicTree<TopicData>.GetTopicDataDelegate       = topic => new TopicData(topic);
                TopicTree<TopicData>.GetChildTopicListDelegate  = GetSubTopics;

                TopicTree<TopicData> topicTree  =
                    new TopicTree<TopicData>(settings.LayoutType == LayoutType.OutlinedLayout);

                if (!topicTree.BuildTopicTree(document.CentralTopic) || topicTree.RowCount < 0)
                {
                    return false;
                }

                OutputDataCache dataCache   = new OutputDataCache(topicTree, settings);
                TextInfo textInfo           = CultureInfo.CurrentCulture.TextInfo;

                return dataCache.FillDataCache() &&
                       dataCache.WriteDataToCsvFile(filePath, textInfo.ANSICodePage, textInfo.ListSeparator);
            }
            catch (Exception e)
            {
                if (interactive)
                {
                    ExcelExportUtilities.HandleError(e, MmExcelExportAddIn.CommandCaption);
                }

                return false;
            }
        }

        private static List<Topic> GetSubTopics(Topic topic)
        {
            List<Topic> subTopics   = new List<Topic>();

            foreach (Topic subTopic in topic.SubTopics())
            {
                subTopics.Add(subTopic);
            }

            return subTopics;
        }
    }
}
