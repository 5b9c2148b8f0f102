using Elnerex.MindManager.Interop;

namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// What the table shows of a topic: its text and, if it has any, its task information.
    /// </summary>
    internal class TopicData
    {
        private readonly string _text;
        private readonly TaskData _taskData;

        public TopicData(Topic topic)
        {
            _text       = topic.Text;
            _taskData   = topic.Task.IsEmpty ? null : new TaskData(topic.Task);
        }

        public string Text
        {
            get { return _text; }
        }

        public TaskData TaskData
        {
            get { return _taskData; }
        }
    }
}
