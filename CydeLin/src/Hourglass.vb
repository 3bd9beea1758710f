Partial Class Hourglass

    Shared iCount_ As Short

    Shared Sub ShowHourglass()

        Cursor.Current = Cursors.WaitCursor
        iCount_ = iCount_ + 1

    End Sub

    ''' <summary>
    ''' The cursor resets only once releases match shows, or when force clears the count.
    ''' </summary>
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
