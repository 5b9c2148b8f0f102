' Keeps one compatibility form, creates it on the first Form read, and reuses it until Destroy
' disposes it, after which Form builds a fresh one.
Option Strict On
Option Explicit On

Imports Elnerex.MindManager.Interop

Friend Class clsCompatibility
    Dim o__frmCompatibility As frmCompatibility = Nothing

    Friend Sub Destroy()
        ' Dispose is skipped when the form has already been disposed.
        If Not o__frmCompatibility Is Nothing Then
            With o__frmCompatibility
                If Not .IsDisposed Then .Dispose()
            End With
            o__frmCompatibility = Nothing
        End If
    End Sub

    Friend ReadOnly Property Form() As frmCompatibility
        Get
            If o__frmCompatibility Is Nothing Then
                o__frmCompatibility = New frmCompatibility()
            End If
            Form = o__frmCompatibility
        End Get
    End Property

End Class
