Imports Elnerex.MindManager.Interop

''' <summary>
''' Runs a caller's delegate inside a document transaction. The same transaction is reused while
''' calls keep passing the same document, and a new one is made only when the document changes or
''' after a failure.
''' </summary>
Class clsTransactionWrapper

    'Define a delegate to execute the undoable action
    Friend Delegate Sub TransactionHandler(ByVal m_Document As Document)

    Private s__Name As String
    Private m__Document As Document = Nothing
    Private WithEvents m__Transaction As Transaction = Nothing
    Private p__Handler As TransactionHandler

#Region " Initializer "
    Friend Sub New(ByVal s_Name As String)
        s__Name = s_Name
    End Sub
#End Region

#Region " Instance Methods "
    ''' <summary>
    ''' Returns False without running the handler when no document is passed and none is open.
    ''' Returns True once the transaction has started and stopped executing, even if the handler
    ''' itself threw.
    ''' </summary>
    Friend Function Execute(ByVal m_Document As Document, _
                            ByVal p_Handler As TransactionHandler, _
                   Optional ByVal b_IsUndoable As Boolean = False, _
                   Optional ByVal s_UndoCaption As String = "") As Boolean

        Dim f_isDone As Boolean = False

        Try
            'Check for known or null Document
            If m_Document Is Nothing Then
                ' ActiveDocument is only read when at least one document is open; otherwise
                ' m_Document stays Nothing and nothing runs.
                If mdlUtil.m_ApplicationObject.Documents.Count > 0 Then _
                    m_Document = mdlUtil.m_ApplicationObject.ActiveDocument
            End If

            'Only proceed if we have a valid Document
            If Not m_Document Is Nothing Then
                'Start a new transaction if the active document has changed
                ' -or- if there is no active Transaction
                If (Not m_Document Is m__Document) _
                Or (m__Transaction Is Nothing) Then
                    ' b_IsUndoable and s_UndoCaption only take effect here, when a new transaction
                    ' is created. Later calls on the same document keep the first caption and undo
                    ' setting.
                    m__Document = m_Document
                    m__Transaction = m__Document.NewTransaction _
                            (s_UndoCaption)
                    m__Transaction.IsUndoable = b_IsUndoable
                End If

                'Set the delegate that we'll use to actually execute the callback
                p__Handler = p_Handler

                'Start the Transaction, passing in our delegate
                If Not m__Transaction Is Nothing Then
                    ' Start raises the Execute event, which calls p__Handler. The loop then blocks
                    ' the caller until the transaction reports it is no longer executing.
                    m__Transaction.Start()
                    System.Threading.Thread.Sleep(10)
                    While m__Transaction.IsExecuting
                        ' Sleep(0) gives up the rest of the time slice on each pass instead of
                        ' sleeping a fixed interval.
                        System.Threading.Thread.Sleep(0)
                    End While
                    f_isDone = True
                End If
            End If

        Catch ex As Exception
            Trace.WriteLine("clsTransactionWrapper(" + s__Name + _
                            ").Execute failed:" + vbNewLine + s__Name + vbNewLine + _
                             ex.Message + vbNewLine + _
                            ex.StackTrace)
            f_isDone = False

            'Destroy the transaction since execution was not successful,
            ' so that we may start fresh next time
            m__Transaction = Nothing
        End Try
        Return f_isDone
    End Function

#End Region

#Region " Transaction Events "
    Private Sub p_Transaction_Execute(ByVal m_Document As Document) _
    Handles m__Transaction.Execute
        Try
            ' Handler exceptions are logged and swallowed here, so they never reach Execute's
            ' Catch and never discard the transaction.
            p__Handler(m_Document)
        Catch ex As Exception
            Trace.WriteLine("clsTransactionWrapper(" + s__Name + _
                            ") execution callback failed:" + vbNewLine + _
                             ex.Message + vbNewLine + _
                            ex.StackTrace)
        End Try
    End Sub
#End Region

#Region " Instance Methods "
    ''' <summary>
    ''' Only drops references. The next Execute creates a fresh transaction, because m__Transaction
    ''' is Nothing.
    ''' </summary>
    Friend Sub Destroy()
        If Not m__Document Is Nothing Then _
        m__Document = Nothing
        If Not m__Transaction Is Nothing Then _
        m__Transaction = Nothing
        p__Handler = Nothing
    End Sub
#End Region
End Class
