Option Compare Text
Option Explicit On
Option Strict On

Imports System.Windows.Forms

Friend Module Hourglass
    ' Purpose: Display an hourglass icon in the cursor when working with network or other slow operations.
    Dim iCount_ As Short = 0                        ' use to keep track of multiple calls to Hourglass routines.

    ''' <summary>
    ''' Each call adds one nesting level. The cursor is restored only when the count returns to
    ''' zero.
    ''' </summary>
    Sub ShowHourglass()
        Cursor.Current = Cursors.WaitCursor
        iCount_ = CShort(iCount_ + 1)
    End Sub

    Sub ReleaseHourglass(Optional ByVal force As Boolean = False)
        ' the default is to decrement the counter but don't reset it to zero unless forced.
        ' if reset is forced then iCount_ will go negative if the number of calls to 
        ' releasehourglass exceeds the number of calls to showhourglass.
        If force = True Then iCount_ = 0 Else iCount_ = CShort(iCount_ - 1)
        ' Two shows and one release keep the wait cursor. Force restores it at once.
        If iCount_ = 0 Then Cursor.Current = Cursors.Default
    End Sub
End Module
