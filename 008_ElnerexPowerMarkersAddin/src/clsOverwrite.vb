Option Strict On
Option Explicit On

imports mm=Elnerex.MindManager.Interop

REM Encapsulating the 'Overwrite' form and using it to manage overwriting of 
REM existing CN_Priority maps

Friend Class clsOverwrite

REM ----------------------------------------------------------------------------
REM ------------------- PRIVATE MEMBER VARIABLES -------------------------------
REM ----------------------------------------------------------------------------

Private o__frmOverwrite As frmOverwrite = Nothing

REM ----------------------------------------------------------------------------
REM ------------------- PUBLIC METHODS -----------------------------------------
REM ----------------------------------------------------------------------------

REM ------------------------------------------------------------------------------
Friend Sub Destroy()
  REM clean up
  If o__frmOverwrite IsNot Nothing Then
    REM close the form if it's still alive
    If o__frmOverwrite.IsDisposed = False Then
      ' The form may already have been disposed, so Dispose is called only while it is still
      ' alive.
      o__frmOverwrite.Dispose()
    End If
	' Clearing the reference makes the next Form read build a new form.
	o__frmOverwrite = Nothing
  End If
End Sub

REM ------------------------------------------------------------------------------
Friend ReadOnly Property Form() As frmOverwrite
REM assures there's one form
    Get
      ' The form is created on first use, and the same instance is returned until Destroy is
      ' called.
      If o__frmOverwrite Is Nothing Then
        o__frmOverwrite = New frmOverwrite
      End If
      Form = o__frmOverwrite
    End Get
End Property
End Class
