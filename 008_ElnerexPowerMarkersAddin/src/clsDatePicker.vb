' Keeps one date picker form, built on the first Form read and reused until Destroy disposes it
' and clears the reference so the next read creates another.
Option Strict On
Option Explicit On

Imports Elnerex.MindManager.Interop

Friend Class clsDatePicker
    Dim o__frmDatePicker As frmDatePicker = Nothing

    Friend Sub Destroy()
        If Not o__frmDatePicker Is Nothing Then
            With o__frmDatePicker
                If Not .IsDisposed Then .Dispose()
            End With
            o__frmDatePicker = Nothing
        End If
    End Sub

    Friend ReadOnly Property Form() As frmDatePicker
        Get
            If o__frmDatePicker Is Nothing Then
                o__frmDatePicker = New frmDatePicker()
            End If
            Form = o__frmDatePicker
        End Get
    End Property

End Class
