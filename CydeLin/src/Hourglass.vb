''' <summary>
''' Shows the wait cursor and counts nested requests, restoring the default cursor only when the
''' count returns to zero. Show and Release share one counter; ShowHourglass and ReleaseHourglass
''' share a separate one, so each pair must be called together.
''' </summary>
Public Class Hourglass
    Private Shared _counter As UInt32 = 0

    Sub New()
    End Sub
    Shared Sub Show()
        _counter += 1
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Shared Sub Release(Optional ByVal forceToDefault As Boolean = False)
        If forceToDefault Then
            _counter = 0
        ElseIf _counter > 0 Then
            _counter -= 1
        End If

        If _counter = 0 Then Cursor.Current = Cursors.Default
    End Sub

    Shared iCount_ As Short

    Shared Sub ShowHourglass()

        Cursor.Current = Cursors.WaitCursor
        iCount_ = iCount_ + 1

    End Sub

    Shared Sub ReleaseHourglass(Optional ByVal force As Boolean = False)
        If force Then
            iCount_ = 0
        Else
            iCount_ = iCount_ - 1
        End If
        If iCount_ = 0 Then
            Cursor.Current = Cursors.Default
        End If
    End Sub

End Class
