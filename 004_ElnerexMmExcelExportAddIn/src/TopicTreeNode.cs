/*
 * Builds a tree of topics in which each node records the grid row and column its topic will
 * occupy, then visits the nodes in pre-order. The static delegates and layout flag are shared by
 * every node of a given T and must be set before SetNodeData runs on the root. SetNodeData fetches
 * the node's data, reports the node, then recurses into children, passing the next free row along
 * so that siblings take consecutive rows. A callback returning false aborts the build with -1.
 */
using System.Collections.Generic;
using Elnerex.MindManager.Interop;

namespace Elnerex.MmExcelExportAddIn
{
    // ReSharper disable InconsistentNaming
    internal delegate T GetTopicDataDelegate<T>(Topic topic)            where T : class;
    internal delegate List<Topic> GetChildTopicListDelegate(Topic topic);
    internal delegate int GetProgressDelegate(int nodeCount);

    internal delegate bool NodeAddedCallbackDelegate<T>(TopicTreeNode<T> node)  where T : class;
    internal delegate bool TraverseCallbackDelegate<T>(ITopicTreeNode<T> node)  where T : class;
    // ReSharper restore InconsistentNaming
    
    internal interface ITopicTreeNode<T> where T : class
    {
        int Row         { get; }
        int Column      { get; }
        int RowCount    { get; }

        T TopicData     { get; }
    }

    internal class TopicTreeNode<T> : ITopicTreeNode<T> where T : class
    {
        #region Instance Members

        /// <summary>
        /// Static, so a new value replaces the delegate for every node of the same T.
        /// </summary>
        private static GetTopicDataDelegate<T>  _topicDataDelegate;
        private static GetChildTopicListDelegate _childTopicListDelegate;
        private static NodeAddedCallbackDelegate<T> _nodeAddedCallbackDelegate;

        private T _topicData;
        /// <summary>
        /// Rows from this node's row to the next free row after its subtree: an outlined leaf has
        /// 1, and a leaf in the other layouts has 0.
        /// </summary>
        private int _rowCount;

        private readonly int _row;
        private readonly int _column;
        private List<TopicTreeNode<T>> _childNodes  = new List<TopicTreeNode<T>>(); 

        #endregion

        #region Construction

        private TopicTreeNode()
        {
        }

        /// <summary>
        /// Construct a TopicTreeNode with a specific row and column.
        /// </summary>
        /// <param name="row">The row in the topic tree.</param>
        /// <param name="column">The column in the topic tree.</param>
        public TopicTreeNode(int row, int column)
        {
            _row    = row;
            _column = column;
        }

        #endregion

        #region Delegates
        
        public static GetTopicDataDelegate<T> TopicDataDelegate
        {
            set { _topicDataDelegate = value; }
        }

        public static GetChildTopicListDelegate ChildTopicListDelegate
        {
            set { _childTopicListDelegate = value; }
        }
        
        public static NodeAddedCallbackDelegate<T> NodeAddedCallbackDelegate
        {
            set { _nodeAddedCallbackDelegate = value; }
        }

        #endregion

        #region properties
        
        public int Row
        {
            get { return _row; }
        }

        public int Column
        {
            get { return _column; }
        }

        public int RowCount
        {
            get { return _rowCount; }
        }

        // ReSharper disable InconsistentNaming
        private static bool _useOutlinedLayout  = true;
        // ReSharper restore InconsistentNaming
        
        public static bool UseOutlinedLayout
        {
            get { return _useOutlinedLayout; }
            set { _useOutlinedLayout = value; }
        }

        public T TopicData
        {
            get { return _topicData; }
        }

        #endregion

        #region Public Methods

        public static bool VerifyDelegates()
        {
            bool valid  = _topicDataDelegate != null                 && 
                          _childTopicListDelegate != null            &&
                          _nodeAddedCallbackDelegate != null;

            return valid;
        }

        /// <summary>
        /// Returns the first row free after this subtree, or -1 if the added callback refused any
        /// node.
        /// </summary>
        public int SetNodeData(Topic topic)
        {
            VerifyDelegates();
            
            _topicData  = (topic == null) ? default(T) : _topicDataDelegate(topic);
            
            // Runs before the children are read, so a refusal stops the build before any deeper
            // topic is visited.
            if (!_nodeAddedCallbackDelegate(this))
            {
                return -1;
            }

            int row     = _row;

            if (_useOutlinedLayout)
            {
                row++;
            }

            foreach (Topic childTopic in _childTopicListDelegate(topic))
            {
                TopicTreeNode<T> childNode  = new TopicTreeNode<T>(row, _column + 1);

                // Each child returns the next free row, which becomes the next sibling's start
                // row.
                row = childNode.SetNodeData(childTopic);
                if (row == -1)
                {
                    return -1;
                }

                _childNodes.Add(childNode);
            }

            // Table trace: a node at row 0 with two leaves places them at rows 0 and 1, gets back
            // 2, and sets RowCount 2. In the outlined layout the leaves go to rows 1 and 2, and
            // RowCount is 3.
            _rowCount   = row - _row;

            // A leaf in the table and pivot layouts still needs its own row, so the returned row
            // moves past it.
            if (!_useOutlinedLayout && row == _row)
            {
                row++;
            }

            return row;
        }

        /// <summary>
        /// Traverses the tree calling the provided call back for every node element. 
        /// </summary>
        /// <param name="callback"></param>
        public void Traverse(TraverseCallbackDelegate<T> callback)
        {
            // Pre-order: each node is visited before its children, and the children in the order
            // they were added.
            callback(this);

            foreach (TopicTreeNode<T> childNode in _childNodes)
            {
                childNode.Traverse(callback);
            }
        }

        #endregion
    }
}
