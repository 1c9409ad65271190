''' <summary>
''' Managed form of user32's LockWindowUpdate for the order trees: one window at a time has its
''' redraw frozen (TreeView.BeginUpdate); a new lock or 0 releases the previous one.
''' </summary>
Module WindowLock
    Private LockedTree As TreeView

    Public Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Integer
        If LockedTree IsNot Nothing Then
            LockedTree.EndUpdate()
            LockedTree = Nothing
        End If
        If hWndLock <> IntPtr.Zero Then
            LockedTree = TryCast(Control.FromHandle(hWndLock), TreeView)
            If LockedTree IsNot Nothing Then LockedTree.BeginUpdate()
        End If
        Return 1
    End Function

    Public Function LockWindowUpdate(ByVal hWndLock As Integer) As Integer
        Return LockWindowUpdate(New IntPtr(hWndLock))
    End Function
End Module
