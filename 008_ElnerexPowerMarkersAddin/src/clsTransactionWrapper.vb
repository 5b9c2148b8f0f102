''' <summary>
''' Runs a caller's handler inside a MindManager transaction. The handler is called from the
''' transaction's Execute event, not directly.
''' </summary>
Friend Class clsTransactionWrapper

	Friend Delegate Sub TransactionHandler(ByVal m_Document As Elnerex.MindManager.Interop.Document)

	Private s__Name As String

	Private m__Document As Elnerex.MindManager.Interop.Document = Nothing
	Private WithEvents m__Transaction As Elnerex.MindManager.Interop.Transaction = Nothing
	Private p__Handler As TransactionHandler

	Friend Sub New(ByVal s_Name As String)

		s__Name = s_Name

	End Sub

	Friend Function Execute(ByVal m_Document As Elnerex.MindManager.Interop.Document, ByVal p_Handler As TransactionHandler, Optional ByVal b_IsUndoable As Boolean = False, Optional ByVal s_UndoCaption As String = "") As Boolean

		Execute = False

		Try

			' With no document given and none open, nothing runs and False is returned.
			If m_Document Is Nothing AndAlso m_MindManager.Documents.Count > 0 Then m_Document = m_MindManager.ActiveDocument

			If Not m_Document Is Nothing Then

				' A new transaction is created only for a different document or after a
				' failure. Otherwise the existing one is reused, and the b_IsUndoable and
				' s_UndoCaption passed on this call are ignored.
				If Not m_Document Is m__Document Or m__Transaction Is Nothing Then
					m__Document = m_Document
					m__Transaction = m__Document.NewTransaction(s_UndoCaption)
					m__Transaction.IsUndoable = b_IsUndoable
				End If

				' Replaced on every call, so the Execute event always runs the handler from
				' the latest call.
				p__Handler = p_Handler

				If Not m__Transaction Is Nothing Then

					'Start the transaction - it will fire the Execute event
					m__Transaction.Start()

					'	Elnerex addin developer recommendation
					'	Be prepared to wait up to 50ms for a transaction to begin.

					Threading.Thread.Sleep(10)

					'	We can also release the processor to other threads at this point, which
					'	gives MindManager a chance to spawn a different thread and execute your
					'	Transaction.Start method. Calling Thread.Sleep(0) will loop until the process
					'	is started

					'	This issue happens generally on every Transaction of Power Markers,
					'	the only way around it is to check the Transaction.IsExecuting property and
					'	don't want until it's set to true.


					While m__Transaction.IsExecuting = True
						' Execute returns only after IsExecuting turns False.
						Threading.Thread.Sleep(0)
					End While


					' True means the transaction ran, not that the handler succeeded. Handler
					' errors are traced in p_Transaction_Execute and not rethrown.
					Execute = True

				End If

			End If

		Catch e As Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_Format("clsTransactionWrapper(%1%).Execute failed:%n%%2%%n%%3%", s__Name, e.Message, e.StackTrace, "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), False)
			Execute = False
			' Dropping the transaction forces the next call to create a new one.
			m__Transaction = Nothing
		End Try

	End Function

	Friend Sub Destroy()
		If Not m__Document Is Nothing Then
			m__Document = Nothing
		End If

		If Not m__Transaction Is Nothing Then
			m__Transaction = Nothing
		End If

		p__Handler = Nothing
	End Sub

	Private Sub p_Transaction_Execute(ByVal m_Document As Elnerex.MindManager.Interop.Document) Handles m__Transaction.Execute
		Try
			p__Handler.Invoke(m_Document)
		Catch e As Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_Format("clsTransactionWrapper(%1%) execution callback failed:%n%%2%%n%%3%", s__Name, e.Message, e.StackTrace, "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), False)
		End Try
	End Sub

End Class
