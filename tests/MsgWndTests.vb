' Drives MsgWnd as the printer's driver does, and reads and closes each message box it shows.
Public Class MsgWndTests
    Private ReadOnly wnd As New VB.MsgWnd()
    Private ReadOnly msg As Integer = CInt(Example.RegisterWindowMessage("WOOSIM_PRT_OK"))

    ''' <summary>
    ''' Returns the texts of the boxes shown while Send runs, in the order they were read, or an
    ''' empty array when none appears.
    ''' </summary>
    Private Function Shown(ByVal msg As Integer, ByVal cmd As Integer, ByVal bytes() As Byte, ByVal length As Integer) As String()
        Dim texts As New List(Of String)
        ' Every 50 ms a tick reads the first open form's private msgbox_text field and closes that
        ' form, so a test never waits on a box.
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick,
            Sub()
                If Application.OpenForms.Count = 0 Then Return
                Dim box As Form = Application.OpenForms(0)
                texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                box.Close()
            End Sub
        closer.Start()
        Example.Send(wnd, msg, cmd, bytes, length)
        ' Disposing stops the timer before the texts are returned.
        closer.Dispose()
        Return texts.ToArray()
    End Function

    <Theory>
    <InlineData("Hello", 5, "Hello")>
    <InlineData("AB" & vbNullChar & vbNullChar & "CD", 6, "AB")>
    Public Sub DataShowsTheBytesUpToTheirEnd(ByVal data As String, ByVal length As Integer, ByVal expected As String)
        ' In the second case the length is 6, but a zero byte sits at index 2, so only "AB" is
        ' expected.
        Assert.Equal({"DATA", expected}, Shown(msg, &H44, Text.Encoding.ASCII.GetBytes(data), length))
    End Sub

    <Theory>
    <InlineData(1, "5A")>
    <InlineData(0, "0")>
    Public Sub StatusAnswerShowsTheStatusByteInHex(ByVal length As Integer, ByVal expected As String)
        ' With length 0 the expected text is "0" even though the byte is &H5A.
        Assert.Equal({"STATUS_ANSWER", expected}, Shown(msg, &H53, {&H5A}, length))
    End Sub

    <Fact>
    Public Sub OtherCommandsAndMessagesShowNoBox()
        ' &H58 is neither the DATA command &H44 nor the STATUS_ANSWER command &H53, and msg + 1 is
        ' not the registered message.
        Assert.Empty(Shown(msg, &H58, {&H5A}, 1))
        Assert.Empty(Shown(msg + 1, &H44, {&H5A}, 1))
    End Sub
End Class
