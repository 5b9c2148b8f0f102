using System;
using System.ComponentModel;
using Elnerex.MindManager.Interop;

namespace Elnerex.MmExcelExportAddIn
{
    internal interface ITopicTree<T> where T : class
    {
        int ColumnCount { get; }
        int RowCount    { get; }

        bool UseOutlinedLayout { get; }

        bool Traverse(TraverseCallbackDelegate<T> callback);
    }

    internal class TopicTree<T> : ITopicTree<T> where T : class
    {
        private TopicTreeNode<T> _rootNode  = new TopicTreeNode<T>(0, 0);

        private int _columnCount;
        private int _rowCount;
        private int _nodeCount;

        private GetProgressDelegate _getProgressDelegate;
        private BackgroundWorker    _backgroundWorker;

        private TopicTree()
        {
        }

        public TopicTree(bool useOutlinedLayout)
        {
            TopicTreeNode<T>.UseOutlinedLayout          = useOutlinedLayout;
            TopicTreeNode<T>.NodeAddedCallbackDelegate  = NodeAddedCallback;
        }
        
        public BackgroundWorker BackgroundWorker
        {
            set { _backgroundWorker = value; }
        }

        #region Delegates

        public static GetTopicDataDelegate<T> GetTopicDataDelegate
        {
            set { TopicTreeNode<T>.TopicDataDelegate = value; }
        }

        public static GetChildTopicListDelegate GetChildTopicListDelegate
        {
            set { TopicTreeNode<T>.ChildTopicListDelegate = value; }
        }

        public GetProgressDelegate GetProgressDelegate
        {
            set { _getProgressDelegate = value; }
        }

        #endregion

        #region Properties

        public int ColumnCount
        {
            get { return _columnCount; }
        }

        public int RowCount
        {
            get { return _rowCount; }
        }
        
        public bool UseOutlinedLayout
        {
            get { return TopicTreeNode<T>.UseOutlinedLayout; }
        }

        #endregion
        
        #region Callback

        /// <summary>
        /// This is called after the TopicTreeNode sets the node data but before it gets its children (if any). 
        /// </summary>
        /// <param name="node"></param>
        /// <returns></returns>
        private bool NodeAddedCallback(TopicTreeNode<T> node)
        {
            // increment node count each time we add a node
            _nodeCount++;

            // verify we actually have a backgroundworker first
            if (_backgroundWorker != null)
            {
                // check to see if they cancelled..
                if (_backgroundWorker.CancellationPending)
                {
                    return false;
                }

                // if they haven't cancelled, let's report progress
                if (_getProgressDelegate != null)
                {
                    _backgroundWorker.ReportProgress(_getProgressDelegate(_nodeCount));
                }
            }

            if (node.Column >= _columnCount)
            {
                ++_columnCount;
            }

            return true;
        }
        
        #endregion

        #region Public Methods

        /// <summary>
        /// Builds the tree using the rootTopic to construct a tree with rootTopic as its root.
        /// </summary>
        /// <param name="rootTopic"></param>
        /// <returns></returns>
        public bool BuildTopicTree(Topic rootTopic)
        {
            if (!TopicTreeNode<T>.VerifyDelegates())
            {
                return false;
            }
            
            try
            {
                _rowCount = _rootNode.SetNodeData(rootTopic);
            }
            catch (SystemException)
            {
                return false;
            }

            return true;
        }
        
        /// <summary>
        /// Traverses the tree calling the callbackFunction on every node.
        /// </summary>
        /// <param name="callback"></param>
        /// <returns></returns>
        public bool Traverse(TraverseCallbackDelegate<T> callback)
        {
            try
            {
                _rootNode.Traverse(callback);
            }
            catch (SystemException)
            {
                return false;
            }

            return true;
        }

        #endregion
    }
}
