' Stand-in for Microsoft.WindowsCE.Forms of the .NET Compact Framework, which only Windows CE
' has: each MessageWindow gets its own Hwnd, and SendMessage hands a Message to the WndProc of
' the window that its HWnd names.
Public Structure Message
    Public HWnd As IntPtr
    Public Msg As Integer
    Public WParam As IntPtr
    Public LParam As IntPtr

    Public Shared Function Create(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wparam As IntPtr, ByVal lparam As IntPtr) As Message
        Return New Message With {.HWnd = hWnd, .Msg = msg, .WParam = wparam, .LParam = lparam}
    End Function
End Structure

Public Class MessageWindow
    Private Shared ReadOnly windows As New Dictionary(Of IntPtr, MessageWindow)

    Public ReadOnly Property Hwnd As IntPtr

    Public Sub New()
        Hwnd = New IntPtr(windows.Count + 1)
        windows.Add(Hwnd, Me)
    End Sub

    Protected Overridable Sub WndProc(ByRef m As Message)
    End Sub

    Public Shared Sub SendMessage(ByRef m As Message)
        windows(m.HWnd).WndProc(m)
    End Sub
End Class
