' Plays the part of the printer's driver, a device's software: it sends a MsgWnd a DATA
' message with the bytes of its first argument, then a STATUS_ANSWER with its second, a hex byte.
Public Module Example
    <DllImport("coredll.dll")>
    Public Function RegisterWindowMessage(ByVal lpString As String) As UInt32
    End Function

    Sub Main(ByVal args() As String)
        Dim wnd As New VB.MsgWnd()
        Dim msg As Integer = CInt(RegisterWindowMessage("WOOSIM_PRT_OK"))
        Dim data() As Byte = Text.Encoding.UTF8.GetBytes(args(0))
        Send(wnd, msg, &H44, data, data.Length)
        Send(wnd, msg, &H53, New Byte() {Convert.ToByte(args(1), 16)}, 1)
    End Sub

    ' Sends cmd and length packed in WParam, and in LParam the bytes with three zero bytes after.
    Public Sub Send(ByVal wnd As VB.MsgWnd, ByVal msg As Integer, ByVal cmd As Integer, ByVal bytes() As Byte, ByVal length As Integer)
        Dim buffer(bytes.Length + 2) As Byte
        bytes.CopyTo(buffer, 0)
        Dim pinned As GCHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned)
        Dim m As Message = Message.Create(wnd.Hwnd, msg, New IntPtr(cmd << 16 Or length), pinned.AddrOfPinnedObject())
        MessageWindow.SendMessage(m)
        pinned.Free()
    End Sub
End Module
